' Carries four strings (application, installation code, registration code and host name) and moves
' them in and out of XML with XmlSerializer. GetFromBytes and GetFromString rebuild instances and
' return Nothing on any deserialization error. Clone makes an independent copy by serializing and
' deserializing in memory. The Restore overloads reuse the generic loader of UserSettingsBase,
' typed to this class.
Imports System.Xml.Serialization
Imports System.IO

Namespace Reg

    Public Class ApplicationInfo
        Inherits Configurazione.UserSettingsBase


#Region " Variabili Private "
        Private mApplication As String
        Private mInstallationCode As String
        Private mRegistrationCode As String
        Private mHostName As String
#End Region ' Variabili Private 

#Region " Proprieta' Pubbliche "

        Public Property Application() As String
            Get
                Return mApplication
            End Get
            Set(ByVal Value As String)
                mApplication = Value
            End Set
        End Property

        Public Property InstallationCode() As String
            Get
                Return mInstallationCode
            End Get
            Set(ByVal Value As String)
                mInstallationCode = Value
            End Set
        End Property

        Public Property RegistrationCode() As String
            Get
                Return mRegistrationCode
            End Get
            Set(ByVal Value As String)
                mRegistrationCode = Value
            End Set
        End Property

        Public Property HostName() As String
            Get
                Return mHostName
            End Get
            Set(ByVal Value As String)
                mHostName = Value
            End Set
        End Property

#End Region


#Region " Contruttori "

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor to create instances when
        ''' deserializing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal application As String, ByVal installationCode As String, ByVal registrationCode As String, ByVal hostName As String)
            MyBase.New()
            mApplication = application
            mInstallationCode = installationCode
            mRegistrationCode = registrationCode
            mHostName = hostName
        End Sub


#End Region ' Contruttori 

#Region " Metodi Pubblici "

        Public Function GetBytes() As Byte()
            Dim mem As New MemoryStream
            Dim serializer As New XmlSerializer(GetType(ApplicationInfo))
            serializer.Serialize(mem, Me)

            mem.Position = 0
            Return mem.GetBuffer

        End Function

        Public Shared Function GetFromBytes(ByVal bytes() As Byte) As ApplicationInfo
            Dim mem As New MemoryStream(bytes)
            Dim serializer As New XmlSerializer(GetType(ApplicationInfo))
            Try
                ' Deserializza l'oggetto
                mem.Position = 0
                ' Any failure while reading, such as malformed XML, returns Nothing instead of
                ' throwing.
                Return serializer.Deserialize(mem)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Shared Function GetFromString(s As String) As ApplicationInfo
            Dim st As New StringReader(s)
            Try
                Dim serializer As New XmlSerializer(GetType(ApplicationInfo))
                Return serializer.Deserialize(st)
            Catch ex As Exception
                Return Nothing
            Finally
                ' Finally closes the reader whether deserialization succeeded or not.
                st.Close()
                st.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Shadows hides the base Clone so callers get an ApplicationInfo back; the copy holds only
        ''' what XmlSerializer writes and reads back.
        ''' </summary>
        Public Shadows Function Clone() As ApplicationInfo
            Dim mem As New MemoryStream
            Dim serializer As New XmlSerializer(GetType(ApplicationInfo))
            serializer.Serialize(mem, Me)

            mem.Position = 0
            Return serializer.Deserialize(mem)
        End Function

        ''' <summary>
        ''' Shadows gives the inherited generic loader an ApplicationInfo-typed entry point, and
        ''' UserSettingsBase decides how the file is read.
        ''' </summary>
        Public Shared Shadows Function Restore(ByVal file As String) As ApplicationInfo
            Return Configurazione.UserSettingsBase.Restore(Of ApplicationInfo)(file)
        End Function

        Public Shared Shadows Function Restore() As ApplicationInfo
            Return Configurazione.UserSettingsBase.Restore(Of ApplicationInfo)()
        End Function
#End Region ' Metodi Pubblici

    End Class

End Namespace
