' Holds per-project driver settings and links them back to their owning Project through Parent.
' The profile folder is checked on every read and write. When Parent is set and the folder is
' blank or missing, it falls back to an empty string if the project file ends in "xml", otherwise
' to the project file's directory, or to the user's documents folder if that path can't be parsed.
' The separator getter forces any value other than a comma or a semicolon back to a semicolon. The
' CSV date format text is looked up by index in the application's configuration.
Option Explicit On
Option Strict On

Imports Landador.Utility
Imports Landador.Extensions

Namespace Driver

    Public Class ProjectOptions
        Private mOPCServerRate As Integer = 500
        Private mGenericProfileFolder As String = String.Empty
        Private mGenericProfileSeparator As String = ProjectOptions.GenericProfileSeparatorSemicolon
        Public Const GenericProfileSeparatorComma As String = ","
        Public Const GenericProfileSeparatorSemicolon As String = ";"
        Private mParent As Project = Nothing
        Private mCsvDateTimeFormatIndex As Integer
        Private mSaveProfileOnDatabase As Boolean
        Private mDatabase As String = String.Empty
        Private mDateTimeFormat As New DateTimeFormats

        ''' <summary>
        ''' XmlIgnore keeps Parent out of serialized output, so it must be set again after loading
        ''' before the folder check can act.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public Property Parent() As Project
            Get
                Return mParent
            End Get
            Set(ByVal value As Project)
                mParent = value
            End Set
        End Property

        Public Property OPCServerRate() As Integer
            Get
                Return mOPCServerRate
            End Get
            Set(ByVal value As Integer)
                mOPCServerRate = value
            End Set
        End Property

        Public Property GenericProfileFolder() As String
            Get
                ' Checking on read as well lets a folder stored before Parent was set be corrected
                ' once Parent is assigned.
                checkProfileFolder()
                Return mGenericProfileFolder
            End Get
            Set(ByVal value As String)
                mGenericProfileFolder = value
                checkProfileFolder()
            End Set
        End Property
        Private Sub checkProfileFolder()
            If mParent IsNot Nothing Then
                If mGenericProfileFolder.IsEmptyOrWhiteSpace OrElse Not IO.Directory.Exists(mGenericProfileFolder) Then
                    If mParent.File.EndsWith("xml") Then
                        mGenericProfileFolder = String.Empty
                        Exit Sub
                    End If
                    Try
                        ' GetDirectoryName throws on a malformed path, which sends the folder to
                        ' the user's Personal folder instead.
                        mGenericProfileFolder = IO.Path.GetDirectoryName(mParent.File)
                    Catch ex As Exception
                        mGenericProfileFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    End Try

                End If
            End If
        End Sub

        Public Property GenericProfileSeparator() As String
            Get
                ' The setter stores any value, so an invalid separator is only replaced here, when
                ' it is read.
                If mGenericProfileSeparator <> GenericProfileSeparatorComma AndAlso mGenericProfileSeparator <> GenericProfileSeparatorSemicolon Then
                    mGenericProfileSeparator = GenericProfileSeparatorSemicolon
                End If
                Return mGenericProfileSeparator
            End Get
            Set(ByVal value As String)
                mGenericProfileSeparator = value
            End Set
        End Property

        Public Property CsvDateTimeFormatIndex As Integer
            Get
                Return mCsvDateTimeFormatIndex
            End Get
            Set(value As Integer)
                mCsvDateTimeFormatIndex = value
            End Set
        End Property

        Public ReadOnly Property CsvDateTimeFormat As String
            Get
                ' Resolves the entry matching the stored index through FindByID on the global
                ' configuration and returns its Desc; the index defaults to 0.
                Return modMain.LandadorApplication.Config.Constants.CsvDateTimeFormat.FindByID(mCsvDateTimeFormatIndex).Desc
            End Get
        End Property

        Public Property SaveProfileOnDatabase() As Boolean
            Get
                Return mSaveProfileOnDatabase
            End Get
            Set(value As Boolean)
                mSaveProfileOnDatabase = value
            End Set
        End Property

        Public Property Database As String
            Get
                Return mDatabase
            End Get
            Set(value As String)
                mDatabase = value
            End Set
        End Property

        Public Property DateTimeFormat As DateTimeFormats
            Get
                Return mDateTimeFormat
            End Get
            Set(value As DateTimeFormats)
                mDateTimeFormat = value
            End Set
        End Property

    End Class

End Namespace
