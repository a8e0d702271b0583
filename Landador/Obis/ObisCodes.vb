' Turns a six-byte OBIS code into readable text, using a settings-backed list of OBIS rows and a
' data set of numbered lookup tables. A lookup takes the first row whose group A matches (or is
' the All wildcard) and whose B–F sets contain the bytes. It fills that row's group placeholders
' with the byte values, then swaps each numbered table placeholder for a table description. Any
' failed step returns the same "not found" text.
Imports Landador.Driver.Cosem

Namespace Obis
    Public Class ObisCodes
        Inherits Configurazione.UserSettingsBase

#Region "shared members"
        ''' <summary>
        ''' Shadows the base Restore overloads so they return a typed ObisCodes loaded through the
        ''' settings base.
        ''' </summary>
        Public Shared Shadows Function Restore(ByVal file As String) As ObisCodes
            Return Configurazione.UserSettingsBase.Restore(Of ObisCodes)(file)
        End Function

        Public Shared Shadows Function Restore() As ObisCodes
            Return Configurazione.UserSettingsBase.Restore(Of ObisCodes)()
        End Function

        Public Shared Shadows Function Restore(ByVal stream As IO.Stream) As ObisCodes
            Return Configurazione.UserSettingsBase.Restore(Of ObisCodes)(stream)
        End Function
#End Region

#Region "constructor"
        Public Sub New()
        End Sub
#End Region

#Region "private members"
        Private ReadOnly mObisDS As New ObisDataSet
        Private ReadOnly mObis As New List(Of ObisRow)
#End Region

#Region "properties"
        ''' <summary>
        ''' XmlIgnore keeps the lookup tables out of the serialized settings; only the row list is
        ''' persisted.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Friend ReadOnly Property ObisDS() As ObisDataSet
            Get
                Return mObisDS
            End Get
        End Property
        Public ReadOnly Property Obis() As List(Of ObisRow)
            Get
                Return mObis
            End Get
        End Property
#End Region


        ''' <summary>
        ''' Reads bytes 0–5 of the octet string, so it needs at least six bytes.
        ''' </summary>
        Public Function GetObisDescription(ByVal oc As OctetString) As String

            With oc
                Return GetObisDescription(.Value(0), .Value(1), .Value(2), .Value(3), .Value(4), .Value(5))
            End With

        End Function

        Public Function GetObisDescription(ByVal a As Byte,
                                             ByVal b As Byte,
                                             ByVal c As Byte,
                                             ByVal d As Byte,
                                             ByVal e As Byte,
                                             ByVal f As Byte) As String

            ' Rows are tried in list order and the first match wins, so a more specific row must
            ' come before a broader one.
            For Each r In mObis
                If (a = r.A OrElse r.A = GroupAcodes.All) AndAlso r.B.Contains(b) AndAlso r.C.Contains(c) AndAlso r.D.Contains(d) AndAlso r.E.Contains(e) AndAlso r.F.Contains(f) Then
                    Dim desc = r.ToString()
                    ' Group placeholders are resolved before table placeholders, so a table lookup
                    ' never sees "$B"-style text.
                    desc = getValue(desc, "B", b)
                    desc = getValue(desc, "C", c)
                    desc = getValue(desc, "D", d)
                    desc = getValue(desc, "E", e)
                    desc = getValue(desc, "F", f)

                    ' "$0" to "$9" name tables. For example, if table 3 of this group A maps to
                    ' group "D" and d = 8, "$3" becomes the description of table row (a, 3, 8).
                    For i = 0 To 9
                        If desc.Contains("$" & i) Then
                            Dim value As Integer
                            Select Case getGroup(a, i)
                                Case "B"
                                    value = b
                                Case "C"
                                    value = c
                                Case "D"
                                    value = d
                                Case "E"
                                    value = e
                                Case "F"
                                    value = f
                                Case Else
                                    ' A table number with no group mapping for this group A cannot
                                    ' be resolved.
                                    Return "Obis description not found!!"
                            End Select
                            Dim tr = mObisDS.Tabelle.FindByGroupATableNumberNumber(a, i, value)
                            If tr Is Nothing Then Return "Obis description not found!!"
                            desc = desc.Replace("$" & i, tr.Description)
                        End If
                    Next

                    Return desc

                End If
            Next

            Return "Obis description not found!!"
        End Function

        ''' <summary>
        ''' Scans the table rows linearly and returns the ObisGroup of the first row with this group
        ''' A and table number, or an empty string if there is none.
        ''' </summary>
        Private Function getGroup(groupA As Integer, tableNumber As Integer) As String
            For Each r In mObisDS.Tabelle
                If r.GroupA = groupA AndAlso r.TableNumber = tableNumber Then
                    Return r.ObisGroup
                End If
            Next
            Return String.Empty
        End Function

        Private Function getValue(s As String, group As String, value As Integer) As String

            ' Plain "$C" is replaced first; "$(C" differs from it, so offset forms are left for
            ' the loop.
            s = s.Replace("$" & group, value.ToString)

            Dim i1, i2 As Integer
            Dim sv As String
            Dim v As Integer

            While s.Contains("$(" & group)
                i1 = s.IndexOf("$(" & group)
                i2 = s.IndexOf(")", i1)
                v = value
                ' Skips the three characters "$(" plus the group letter. For example, "$(C+2)"
                ' with value 5 gives sv = "+2" and becomes 7, and "$(C-1)" becomes 4.
                sv = s.Substring(i1 + 3, i2 - i1 - 3).Trim
                v += CInt(sv)
                s = s.Substring(0, i1) & v & s.Substring(i2 + 1)
            End While

            Return s
        End Function

    End Class
End Namespace
