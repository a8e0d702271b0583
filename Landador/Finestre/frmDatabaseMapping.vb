' Maps variables from the project's connections onto database variables and keeps the results in
' the project. On load the form takes its colours from its owner, fills the database control from
' the project's database and existing mappings, and fills the other control from the connections.
' Dropping a list of variables on the database control pairs each one, in order, with a database
' variable and adds every pair to the project. The Setting property saves and restores the window
' bounds, the three splitter positions and both grids' column widths.
Option Explicit On
Option Strict On

Imports Landador.Database
Imports Landador.Settings

Namespace Finestre

    Friend Class frmDatabaseMapping
        Inherits System.Windows.Forms.Form

        Private mInitOK As Boolean
        Private mProject As Driver.Project
        Private mLandadorApplication As Landador.LandadorApplication
        Private mModificato As Boolean
        Private mIsOK As Boolean
        Dim mEP As New ErrorProvider

        Public Sub New(ByVal ma As LandadorApplication)
            MyBase.New()

            'Chiamata richiesta da Progettazione Windows Form.
            InitializeComponent()

            mLandadorApplication = ma
            mProject = ma.Progetto
            mInitOK = True

        End Sub

        ''' <summary>
        ''' Get builds a new snapshot from the live controls on each call. Set does nothing when
        ''' given Nothing.
        ''' </summary>
        Public Property Setting() As Landador.Mapping.MappingSetting
            Get
                Dim mDBSetting As New Landador.Mapping.MappingSetting()

                With mDBSetting
                    .Left = Me.Left
                    .Top = Me.Top
                    .Width = Me.Width
                    .Height = Me.Height
                    .State = Me.WindowState

                    .SplitPosition = Me.VSplitter.SplitPosition

                    .LeftSplitPosition = ctlDatabase.SplitPosition
                    .RightSplitPosition = ctlDlms.SplitPosizion
                    .LeftGrdColumnsWidth.Clear()
                    .LeftGrdColumnsWidth.AddRange(ctlDatabase.GrdColumnsWidth)
                    .RightGrdColumnsWidth.Clear()
                    .RightGrdColumnsWidth.AddRange(ctlDlms.GrdColumnsWidth)

                End With
                Return mDBSetting
            End Get
            Set(ByVal Value As Landador.Mapping.MappingSetting)
                If Value IsNot Nothing Then
                    With Value
                        Me.SetBounds(.Left, .Top, .Width, .Height)

                        ' A minimized saved state is reopened as Normal, so the form never comes
                        ' back minimized.
                        If .State = System.Windows.Forms.FormWindowState.Minimized Then
                            .State = System.Windows.Forms.FormWindowState.Normal
                        End If
                        Me.WindowState = .State

                        Me.VSplitter.SplitPosition = .SplitPosition

                        ' Positions of zero or less are skipped, so the controls keep their
                        ' current split.
                        If .LeftSplitPosition > 0 Then ctlDatabase.SplitPosition = .LeftSplitPosition
                        If .RightSplitPosition > 0 Then ctlDlms.SplitPosizion = .RightSplitPosition
                        ctlDatabase.GrdColumnsWidth = .LeftGrdColumnsWidth
                        ctlDlms.GrdColumnsWidth = .RightGrdColumnsWidth
                    End With
                End If
            End Set
        End Property
        Private Sub rendering()
            Dim bg As Color
            Dim darkColore As Color
            Dim darkBorder As Color


            ' With the default Control colour the form keeps its system colours. Otherwise the
            ' splitter gets the owner colour darkened by 30 and the two labels the colour darkened
            ' by 15.
            If Me.Owner.BackColor = SystemColors.Control Then Exit Sub
            bg = Me.Owner.BackColor
            darkColore = Landador.Controlli.Drawing.Colors.DarkColor(bg, 15)
            darkBorder = Landador.Controlli.Drawing.Colors.DarkColor(bg, 30)

            VSplitter.BackColor = darkBorder

            lblPnlDX.BackColor = darkColore
            lblPnlSX.BackColor = darkColore

            Me.BackColor = bg
        End Sub

        Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Icon = Landador.AssemblyVersion.Icon

            rendering()

            ctlDatabase.UpdateTV(mProject.DatabaseProject, mProject.DatabaseMappings)
            ctlDlms.UpdateTV(mProject.Connessioni)
        End Sub

        Private Sub ctlDatabase_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctlDatabase.DragDrop
            Dim data As Object

            ' Only a payload of type List(Of IVariable) is handled. Any other dropped data is
            ' ignored.
            data = e.Data.GetData(GetType(List(Of Driver.IVariable)))

            If data IsNot Nothing Then
                Dim V As List(Of Driver.IVariable) = DirectCast(data, List(Of Driver.IVariable))
                dragDropVar(V)
            End If
        End Sub

        Private Sub ctlDatabase_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDatabase.TextChanged
            mLandadorApplication.Modificato = True
        End Sub

        Private Sub dragDropVar(ByVal variabili As List(Of Driver.IVariable))
            Dim v As Driver.IVariable
            Dim i As Integer
            Dim mMapping As Mapping.Mapping
            Dim mVar As Database.Driver.Variabile

            ' Nothing is mapped unless the database control reports a valid starting row.
            If ctlDatabase.IsStartingRowOK() = False Then Return
            ctlDatabase.EliminaVariabili(variabili.Count)

            i = 0
            For Each v In variabili
                ' Dropped variable number i is paired with database variable i. With 5 dropped and
                ' GetVar returning Nothing at index 3, only 3 mappings are made and the last 2
                ' variables are left unmapped.
                mVar = ctlDatabase.GetVar(i)
                If mVar Is Nothing Then Exit For

                mMapping = New Mapping.Mapping(New Mapping.DlmsMap(v), New Mapping.DatabaseMap(mVar))
                ' Each mapping is stored twice: in the project's mapping list and in the
                ' dictionary keyed by its database variable.
                mProject.DatabaseMappings.Add(mMapping)
                mProject.DatabaseProject.DictionaryVars.Add(mVar, mMapping)


                i += 1
            Next


            ' The grid is redrawn once, after all pairs are added.
            ctlDatabase.UpdateGrid()

            mLandadorApplication.Modificato = True
        End Sub
        Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
            ' The help topic is read from the form's Tag.
            mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
        End Sub

        Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' This button only closes the form, the same as the Close button.
        ''' </summary>
        Private Sub btnDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabase.Click
            Me.Close()
        End Sub

    End Class

End Namespace
