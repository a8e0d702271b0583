' Maps an OBJECT IDENTIFIER on the wire to a small enum of known names. A fixed six-byte prefix is
' followed by a group byte and a member byte. The constructor checks and consumes the prefix, then
' picks the enum value from the two trailing bytes and throws PduException on anything unknown. A
' single leading zero byte decodes as BAD instead. Bytes writes the same prefix and the two bytes
' back, so decoding and encoding are inverses for every value except BAD.
Imports System
Imports System.Collections.Generic
Imports Landador.Extensions


Namespace Driver.Cosem

  ''' <summary>
  ''' Represents OBJECT IDENTIFIER type.
  ''' </summary>
  Public Class BerObjectIdentifier

#Region " Enums "

    ''' <summary>
    ''' Represents BerOBJECT IDENTIFIER known values.
    ''' </summary>
    Enum ObjectIdentifierValue
      ''' <summary>
      ''' Set only when the input starts with a zero byte; Bytes has no case for it and emits just
      ''' the prefix.
      ''' </summary>
      BAD = -1
      ''' <summary>
      ''' LN through SN_WITH_CIPHERING take the implicit numbers 0..3. These are not wire bytes: LN
      ''' is written as group 1, member 1.
      ''' </summary>
      LN
      SN
      LN_WITH_CIPHERING
      SN_WITH_CIPHERING
      ''' <summary>
      ''' NO_SECURITY and the values after it take 10..17. On the wire they are group 2 with member
      ''' 0..7, so the member byte equals the enum number minus 10.
      ''' </summary>
      NO_SECURITY = 10
      LOW_SECURITY
      HIGH_SECURITY
      HIGH_SECURITY_MD5
      HIGH_SECURITY_SHA1
      HIGH_SECURITY_GMAC
      HIGH_SECURITY_SHA256
      HIGH_SECURITY_ECDSA
    End Enum

#End Region ' Enums

#Region " Members "

    ''' <summary>
    ''' Protected so that MechanismName can set it directly from its own constructors.
    ''' </summary>
    Protected mValue As ObjectIdentifierValue

#End Region ' Members

#Region " Constructors "

    ''' <summary>
    ''' The default is LN, which the byte constructor keeps until a valid value replaces it.
    ''' </summary>
    Public Sub New()
      mValue = ObjectIdentifierValue.LN
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      Dim message As String = "BerObjectIdentifier: illegal value {0}."
      Dim expected As Byte() = New Byte() {&H7, &H60, &H85, &H74, &H5, &H8}

      ' A zero first byte consumes only that byte; Remove(&H0) drops the first element equal to
      ' zero, which is the first element here.
      If bytes(0) = &H0 Then
        mValue = ObjectIdentifierValue.BAD
        bytes.Remove(&H0)
        Return
      End If

      Dim i As Integer
      ' The prefix is compared before anything is removed, so a mismatch throws with the list
      ' untouched. A list shorter than the prefix makes the List indexer throw.
      For i = 0 To expected.Length - 1
        If bytes(i) <> expected(i) Then Throw New PduException(message.FormatWith(bytes(i).ToString))
      Next i
      bytes.RemoveRange(0, expected.Length)

      ' Group byte and member byte; together with the prefix, eight bytes are consumed in total.
      Dim val1 As Integer = bytes(0)
      Dim val2 As Integer = bytes(1)
      bytes.RemoveRange(0, 2)

      ' Group 1 holds the four context names. Any other member byte throws with that byte in the
      ' message.
      If val1 = &H1 Then
        Select Case val2
          Case &H1
            mValue = ObjectIdentifierValue.LN
          Case &H2
            mValue = ObjectIdentifierValue.SN
          Case &H3
            mValue = ObjectIdentifierValue.LN_WITH_CIPHERING
          Case &H4
            mValue = ObjectIdentifierValue.SN_WITH_CIPHERING
          Case Else
            Throw New PduException(message.FormatWith(val2.ToString))
        End Select
      ElseIf val1 = &H2 Then
        ' Group 2 holds the authentication mechanisms. The Exit Select lines have no effect, since
        ' VB never falls through cases.
        Select Case val2
          Case &H0
            mValue = ObjectIdentifierValue.NO_SECURITY
            Exit Select
          Case &H1
            mValue = ObjectIdentifierValue.LOW_SECURITY
            Exit Select
          Case &H2
            mValue = ObjectIdentifierValue.HIGH_SECURITY
            Exit Select
          Case &H3
            mValue = ObjectIdentifierValue.HIGH_SECURITY_MD5
            Exit Select
          Case &H4
            mValue = ObjectIdentifierValue.HIGH_SECURITY_SHA1
            Exit Select
          Case &H5
            mValue = ObjectIdentifierValue.HIGH_SECURITY_GMAC
            Exit Select
          Case &H6
            mValue = ObjectIdentifierValue.HIGH_SECURITY_SHA256
            Exit Select
          Case &H7
            mValue = ObjectIdentifierValue.HIGH_SECURITY_ECDSA
            Exit Select
          Case Else
            Throw New PduException(message.FormatWith(val2.ToString))
        End Select
      Else
        ' By this point all eight bytes have already been removed from the list, so the caller's
        ' list is consumed even though decoding fails.
        Throw New PduException(message.FormatWith(val1.ToString))
      End If
    End Sub

#End Region ' Constructors

#Region " Properties "

    ''' <summary>
    ''' Returns or sets value of BerObjectIdentifier.
    ''' </summary>
    Public Property Value() As ObjectIdentifierValue
      Get
        Return mValue
      End Get
      Set(value As ObjectIdentifierValue)
        mValue = value
      End Set
    End Property

    ''' <summary>
    ''' Example: HIGH_SECURITY encodes as the six prefix bytes followed by 2, 2. BAD matches no case
    ''' and yields only the six prefix bytes.
    ''' </summary>
    Public Overridable ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        With bs
          .Add(&H7)
          .Add(&H60)
          .Add(&H85)
          .Add(&H74)
          .Add(&H5)
          .Add(&H8)

          ' Mirrors the constructor's mapping, so a decoded value re-encodes to the same eight
          ' bytes.
          Select Case mValue
            Case ObjectIdentifierValue.LN
              .Add(&H1)
              .Add(&H1)
              Exit Select
            Case ObjectIdentifierValue.SN
              .Add(&H1)
              .Add(&H2)
              Exit Select
            Case ObjectIdentifierValue.LN_WITH_CIPHERING
              .Add(&H1)
              .Add(&H3)
              Exit Select
            Case ObjectIdentifierValue.SN_WITH_CIPHERING
              .Add(&H1)
              .Add(&H4)
              Exit Select
            Case ObjectIdentifierValue.NO_SECURITY
              .Add(&H2)
              .Add(&H0)
              Exit Select
            Case ObjectIdentifierValue.LOW_SECURITY
              .Add(&H2)
              .Add(&H1)
              Exit Select
            Case ObjectIdentifierValue.HIGH_SECURITY
              .Add(&H2)
              .Add(&H2)
              Exit Select
            Case ObjectIdentifierValue.HIGH_SECURITY_MD5
              .Add(&H2)
              .Add(&H3)
              Exit Select
            Case ObjectIdentifierValue.HIGH_SECURITY_SHA1
              .Add(&H2)
              .Add(&H4)
              Exit Select

            Case ObjectIdentifierValue.HIGH_SECURITY_GMAC
              .Add(&H2)
              .Add(&H5)
              Exit Select
            Case ObjectIdentifierValue.HIGH_SECURITY_SHA256
              .Add(&H2)
              .Add(&H6)
              Exit Select
            Case ObjectIdentifierValue.HIGH_SECURITY_ECDSA
              .Add(&H2)
              .Add(&H7)
              Exit Select

          End Select
        End With

        Return bs
      End Get
    End Property


#End Region ' Properties

#Region " Public Methods "

    ''' <summary>
    ''' Returns the enum member name, for example LOW_SECURITY.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return mValue.ToString()
    End Function

#End Region ' Public Methods

  End Class

End Namespace
