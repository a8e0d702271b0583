' Decodes an installation code string into its raw bytes and reads identifiers, a version and a
' platform from them. Separators are removed before Base32 decoding. The application and hardware
' IDs are taken from the text of the decoded bytes. The last two bytes hold the version and
' platform. A blank string gives Nothing bytes, empty IDs and versions of -1. Equality compares
' the raw bytes, so two codes match when they decode to identical bytes.
Imports System.Security.Principal
Imports Landador.Extensions

Friend Class InstallationCode

#Region " Properties "

    Public ReadOnly Property ComputerType() As Utils.HardwareInfo.Platforms
        Get
            Return mComputerType
        End Get
    End Property
    Public ReadOnly Property MajorVersion() As Integer
        Get
            Return mMajorVersion
        End Get
    End Property

    Public ReadOnly Property MinorVersion() As Integer
        Get
            Return mMinorVersion
        End Get
    End Property

    Public ReadOnly Property HardwareID() As String
        Get
            Return mHardwareID
        End Get
    End Property

    Public ReadOnly Property ApplicationID() As String
        Get
            Return mApplicationID
        End Get
    End Property

    Public ReadOnly Property InstallationCodeString() As String
        Get
            Return mInstallationCodeString
        End Get
    End Property

#End Region

    Private ReadOnly mInstallationCodeString As String
    Private ReadOnly mApplicationID As String
    Private ReadOnly mHardwareID As String
    Private ReadOnly mMajorVersion As Integer
    Private ReadOnly mMinorVersion As Integer

    ''' <summary>
    ''' Zero is the default, and it is also used for platform values that are out of range.
    ''' </summary>
    Private ReadOnly mComputerType As Utils.HardwareInfo.Platforms = 0

    ''' <summary>
    ''' These are the decoded bytes, and the equality operators compare only this field.
    ''' </summary>
    Friend mCodice() As Byte

#Region " Constructors "
    Public Sub New(installationCodeString As String)
        mInstallationCodeString = installationCodeString
        Dim installationCode() As Byte = Nothing

        ' Blank or whitespace input skips decoding, leaves installationCode as Nothing, and takes
        ' the Else branch.
        If installationCodeString.IsNotEmptyOrWhiteSpace Then
            installationCode = Base32.Base32ToBytes(Base32.TogliSeparatore(installationCodeString))
        End If

        If installationCode IsNot Nothing Then
            mCodice = installationCode
            ' The IDs are cut from the text produced by Base32.BytesToString, not from the
            ' original input. Characters 1–8 form the application ID and characters 9–16 form the
            ' hardware ID.
            mApplicationID = Left(Base32.BytesToString(installationCode), 8)
            mHardwareID = Mid(Base32.BytesToString(installationCode), 9, 8)
            ' This assumes at least two bytes. The second-to-last byte packs two nibbles: for
            ' example, &H23 gives major version 3 (low nibble) and platform 2 (high nibble). The
            ' last byte is the minor version.
            Dim version As Byte = installationCode(installationCode.Length - 2)
            mMajorVersion = version And &HF
            mMinorVersion = installationCode(installationCode.Length - 1)
            Dim computerType As Byte = version >> 4
            ' The high nibble ranges from 0 to 15, and only values 0–5 are converted to a
            ' platform.
            If computerType < 6 Then
                mComputerType = CType(computerType, Utils.HardwareInfo.Platforms)
            Else
                mComputerType = 0
            End If
        Else
            mCodice = Nothing
            mApplicationID = String.Empty
            mMajorVersion = -1
            mMinorVersion = -1
            mHardwareID = String.Empty
            mComputerType = 0
        End If
    End Sub
#End Region

#Region " Operators Overloading "
    Public Shared Operator <>(ic1 As InstallationCode, ic2 As InstallationCode) As Boolean
        Return Not ic1 = ic2
    End Operator
    ''' <summary>
    ''' Two codes are equal when their bytes have the same length and match at every index, or when
    ''' both are Nothing. A code with Nothing bytes never equals one with bytes.
    ''' </summary>
    Public Shared Operator =(ic1 As InstallationCode, ic2 As InstallationCode) As Boolean
        If ic1.mCodice IsNot Nothing AndAlso ic2.mCodice IsNot Nothing Then
            Dim risultato As Boolean = False

            If ic1.mCodice.Length = ic2.mCodice.Length Then
                risultato = True
                For indice As Integer = 0 To ic1.mCodice.Length - 1
                    risultato = risultato And (ic1.mCodice(indice) = ic2.mCodice(indice))
                Next
            End If
            Return risultato
        ElseIf ic1.mCodice Is Nothing AndAlso ic2.mCodice Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Operator
#End Region

#Region " Functions "

#End Region

End Class
