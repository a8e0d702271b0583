' Holds the result-source-diagnostic CHOICE, which is either an ACSE service-user or an ACSE
' service-provider diagnostic. The setters keep only one alternative non-null at a time. Decoding
' skips a leading byte and reads the context tag (&HA1 for the user, &HA2 for the provider). It
' then skips one byte, requires a &H2 tag and hands the remaining list to the chosen child. Bytes
' writes &H5, the context tag, &H3 and &H2, followed by the child's bytes, which is the same
' layout the constructor reads.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml.Serialization
Imports Landador.Utils
Imports Landador.Extensions

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents ResultSourceDiagnostic CHOICE of AareApdu.
  ''' </summary>
  Friend Class ResultSourceDiagnostic

#Region " Members "

    ''' <summary>
    ''' At most one of these two fields is set when the values come through the setters or the byte
    ''' constructor.
    ''' </summary>
    Private mAcseServiceUser As AcseServiceUser
    Private mAcseServiceProvider As AcseServiceProvider

#End Region ' Members

#Region " Properties "

    ''' <summary>
    ''' Returns or sets AcseServiceUser CHOICE Value.
    ''' </summary>
    Public Property AcseServiceUser() As AcseServiceUser
      Get
        Return mAcseServiceUser
      End Get
      Set(value As AcseServiceUser)
        ' Assigning a non-null user value clears the provider value. Assigning Nothing clears only
        ' this side and leaves the other one unchanged.
        mAcseServiceUser = value
        If mAcseServiceUser IsNot Nothing Then
          mAcseServiceProvider = Nothing
        End If
      End Set
    End Property

    ''' <summary>
    ''' Returns or sets AcseServiceProvider CHOICE Value.
    ''' </summary>
    Public Property AcseServiceProvider() As AcseServiceProvider
      Get
        Return mAcseServiceProvider
      End Get
      Set(value As AcseServiceProvider)
        ' Same rule as the AcseServiceUser setter, with the roles swapped.
        mAcseServiceProvider = value
        If mAcseServiceProvider IsNot Nothing Then
          mAcseServiceUser = Nothing
        End If
      End Set
    End Property

#End Region ' Properties

#Region " Methods "

    Public Sub New()

    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' The first byte is discarded without a check; Bytes writes &H5 in this position.
      bytes.RemoveAt(0)
      Dim tag1 As Integer = bytes(0)
      bytes.RemoveAt(0)
      Select Case tag1
        Case &HA1
          ' Discards the byte that Bytes writes as &H3, again without a check.
          bytes.RemoveAt(0)
          Dim tag2 As Integer = bytes(0)
          bytes.RemoveAt(0)
          If tag2 <> &H2 Then Throw New PduException("ResultSourceDiagnostic: Unexpected tag 2 - " + tag2.ToString)
          mAcseServiceUser = New AcseServiceUser(bytes)
        Case &HA2
          bytes.RemoveAt(0)
          Dim tag2 As Integer = bytes(0)
          bytes.RemoveAt(0)
          If tag2 <> &H2 Then Throw New PduException("ResultSourceDiagnostic: Unexpected tag 2 - " + tag2.ToString)
          mAcseServiceProvider = New AcseServiceProvider(bytes)

        Case Else
          Throw New PduException("ResultSourceDiagnostic: Unexpected tag 1 -" + tag1.ToString)
      End Select

    End Sub

    Public Overridable ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
      Get
        Dim bs As New List(Of Byte)

        With bs
          .Add(&H5)

          ' Encoding needs one alternative to be set; the partly filled list is discarded when
          ' this throws.
          If mAcseServiceProvider Is Nothing AndAlso mAcseServiceUser Is Nothing Then
            Throw New PduException("ResultSourceDiagnostic: AcseServiceProvider and AcseServiceUser are nothing.")
          End If

          ' The user alternative takes priority if both were somehow set.
          If mAcseServiceUser IsNot Nothing Then
            .Add(&HA1)
            .Add(&H3)
            .Add(&H2)
            .AddRange(mAcseServiceUser.Bytes)
          Else
            .Add(&HA2)
            .Add(&H3)
            .Add(&H2)
            .AddRange(mAcseServiceProvider.Bytes)
          End If
        End With

        Return bs
      End Get
    End Property

    ''' <summary>
    ''' Lists both alternatives, provider first, whichever of them is set.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim sb As New StringBuilder()
      sb.AppendLine(Misc.MemberToString("AcseServiceProvider", mAcseServiceProvider))
      sb.AppendLine(Misc.MemberToString("AcseServiceUser", mAcseServiceUser))
      Return sb.ToString
    End Function

#End Region '  Methods

  End Class

End Namespace
