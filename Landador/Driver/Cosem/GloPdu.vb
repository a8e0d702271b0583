' Wraps a globally ciphered PDU and holds both its encrypted and decrypted bytes. Parsing reads a
' variable-length size, keeps that many bytes as the encrypted value, and asks the device to
' decrypt a copy of the original input. Setting ValueDecrypted asks the device to encrypt the new
' plain bytes and replaces the stored ciphertext, so Bytes always returns the current encrypted
' form.
Imports System.Text
Imports Landador.Risorse

Namespace Driver.Cosem
    Public Class GloPdu
        Inherits PDU

        ''' <summary>
        ''' The ciphertext as it goes on the wire. It is refreshed whenever ValueDecrypted is set.
        ''' </summary>
        Private mValueCrypted As New List(Of Byte)
        Private mValueDecrypted As New List(Of Byte)

        Public ReadOnly Property ValueCrypted() As System.Collections.Generic.List(Of Byte)
            Get
                Return mValueCrypted
            End Get
        End Property

        Public Property ValueDecrypted() As System.Collections.Generic.List(Of Byte)
            Get
                Return mValueDecrypted
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of Byte))
                ' The caller's list is kept by reference, and the ciphertext is recomputed
                ' immediately with this PDU's type.
                mValueDecrypted = value
                mValueCrypted = mDisp.Encrypt(mType, mValueDecrypted)
            End Set
        End Property

        ''' <summary>
        ''' Sets the type and device directly instead of calling a base constructor that takes the
        ''' device.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo, ByVal type As PDU.PduType)
            mType = type
            mDisp = disp
        End Sub

        Public Sub New(ByVal disp As Dispositivo, ByVal type As PDU.PduType, ByVal bytes As System.Collections.Generic.List(Of Byte))
            Me.New(disp, type)
            ' Snapshot of the input taken before anything is consumed; this full copy is what
            ' Decrypt receives below.
            Dim tmp As New System.Collections.Generic.List(Of Byte)
            tmp.AddRange(bytes)
            ' The length is decoded from the live list, and the next l entries of that list are
            ' then treated as the encrypted part.
            Dim l As Integer = Misc.DecodeVarLengthUnsignedInteger(bytes)
            ' ora dovrei avere la lunghezza della parte criptata
            If bytes.Count < l Then
                Throw New PduException(Me, TestiApp.BadNumberOfBytes)
            End If
            ' Aggiorna la proprietà e metti i bytes crittati nello array interno 
            mValueCrypted.Clear()
            ' Those l bytes are copied into the internal buffer and removed from the caller's
            ' list, leaving any following bytes for the caller.
            mValueCrypted.AddRange(bytes.GetRange(0, l))
            bytes.RemoveRange(0, l)
            ' metti i bytes decrittati nello array interno 
            mCipherResult = mDisp.Decrypt(mType, tmp)
            mValueDecrypted = mCipherResult.ValueDecrypted
        End Sub

        ''' <summary>
        ''' Returns a new list, so callers cannot change the stored ciphertext through it.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                Dim l = New System.Collections.Generic.List(Of Byte)
                l.AddRange(mValueCrypted)
                Return l
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            sb.AppendLine(Misc.MemberToString("Value", Landador.Extensions.StringExtensions.BytesToHexString(mValueCrypted.ToArray, " ")))
            ' mCipherResult is set only by the parsing constructor, so built PDUs show just the
            ' hex value.
            If mCipherResult IsNot Nothing Then
                sb.AppendLine(mCipherResult.ToString)
            End If
            Return sb.ToString
        End Function
    End Class
End Namespace
