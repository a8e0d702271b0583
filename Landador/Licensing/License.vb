Imports System.IO
Imports System.Net
Imports System.Threading.Tasks
Imports Landador.Extensions
Imports Landador.McLog

Namespace Licensing

	''' <summary>
	''' The licence of the program. Only the licence server can grant it: the installation code and
	''' the registration code stored on this machine are sent to it, at the address of the setting
	''' LicenseServer in the program's .config file, and its answer is kept until the next check.
	''' Until the server grants it, the program runs with its demo limits.
	''' </summary>
	Public Class License

		Private Const ApplicationId As String = "DLMS2MBS"

		Private ReadOnly mLogger As Log
		Private mLicenzaOK As Boolean
		Private mOption1OK As Boolean

		Public Sub New(ByVal logger As Log)
			mLogger = logger
		End Sub

		Private Shared ReadOnly Property RegistrationFile As String
			Get
				Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Landador", "Registration.xml")
			End Get
		End Property

		''' <summary>The licence server: the setting LicenseServer, or its default.</summary>
		Public Shared Property ServerAddress As String = If(System.Configuration.ConfigurationManager.AppSettings("LicenseServer"), "http://127.0.0.1:8524/check")

		''' <summary>
		''' This machine's installation code: application id, a hardware id taken from the machine
		''' name, then the platform and major version in one byte and the minor version, in Base32
		''' with separators.
		''' </summary>
		Public Shared Function GetInstallationCode() As String
			Dim hash = System.Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(Environment.MachineName))
			Dim hardwareId = BitConverter.ToString(hash, 0, 4).Replace("-", "")
			Dim version = Reflection.Assembly.GetExecutingAssembly().GetName().Version
			Dim platform = If(Environment.OSVersion.Platform = PlatformID.Unix, 5, 0)
			Dim bytes As New List(Of Byte)(Base32.StringToBytes(ApplicationId & hardwareId))
			bytes.Add(CByte((platform << 4) Or (version.Major And &HF)))
			bytes.Add(CByte(version.Minor And &HFF))
			Return Base32.InserisciSeparatore(Base32.BytesToBase32(bytes.ToArray))
		End Function

		Public Function LicenzaOK() As Boolean
			Return mLicenzaOK
		End Function

		''' <summary>Option 1: the generic and load profiles without demo limits.</summary>
		Public Function Option1LicenseIsOK() As Boolean
			Return mLicenzaOK AndAlso mOption1OK
		End Function

		''' <summary>Called when the driver starts (True) and stops (False).</summary>
		Public Sub LicenseControl(ByVal start As Boolean)
			If start AndAlso Not mLicenzaOK Then
				mLogger?.WriteAvviso("Demo Mode: no licence", True)
			End If
		End Sub

		''' <summary>Asks the licence server; anything but its grant leaves the licence refused.</summary>
		Public Async Function CheckIfLicenseIsValid() As Task
			Dim info = readRegistration()
			Dim answer As String = String.Empty
			Try
				Using client As New WebClient()
					client.QueryString.Add("installation", GetInstallationCode())
					client.QueryString.Add("registration", If(info?.RegistrationCode, String.Empty))
					answer = Await client.DownloadStringTaskAsync(ServerAddress)
				End Using
			Catch ex As Exception
				mLogger?.WriteError(ex.Message, True)
			End Try
			Dim granted = answer.Trim.StartsWith("GRANTED")
			mLicenzaOK = granted
			mOption1OK = granted AndAlso answer.Contains("OPTION1")
			If Not granted Then mLogger?.WriteAvviso("Licence refused: " & answer.Trim, True)
		End Function

		Private Shared Function readRegistration() As Reg.ApplicationInfo
			If Not File.Exists(RegistrationFile) Then Return Nothing
			Return Reg.ApplicationInfo.GetFromString(File.ReadAllText(RegistrationFile))
		End Function

		''' <summary>
		''' The registration form: shows the installation code and stores the registration code
		''' entered, then asks the licence server.
		''' </summary>
		Public Sub ShowLicenceForm(ByVal owner As IWin32Window)
			Dim code = GetInstallationCode()
			Dim info = If(readRegistration(), New Reg.ApplicationInfo(ApplicationId, code, String.Empty, Environment.MachineName))
			Using frm As New Form With {.Text = "Registration", .FormBorderStyle = FormBorderStyle.FixedDialog,
					.StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(520, 150),
					.MinimizeBox = False, .MaximizeBox = False}
				Dim txtCode As New TextBox With {.Text = code, .ReadOnly = True, .Bounds = New Rectangle(150, 15, 355, 20), .Name = "txtInstallationCode"}
				Dim txtReg As New TextBox With {.Text = info.RegistrationCode, .Bounds = New Rectangle(150, 50, 355, 20), .Name = "txtRegistrationCode"}
				Dim btnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(345, 110, 75, 25)}
				Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(430, 110, 75, 25)}
				frm.Controls.AddRange({New Label With {.Text = "Installation code", .Bounds = New Rectangle(10, 18, 135, 20)}, txtCode,
					New Label With {.Text = "Registration code", .Bounds = New Rectangle(10, 53, 135, 20)}, txtReg, btnOk, btnCancel})
				frm.AcceptButton = btnOk
				frm.CancelButton = btnCancel
				If frm.ShowDialog(owner) = DialogResult.OK Then
					info.InstallationCode = code
					info.RegistrationCode = txtReg.Text.Trim
					Directory.CreateDirectory(Path.GetDirectoryName(RegistrationFile))
					info.Save(RegistrationFile)
					' Off the UI thread: its awaits would wait for this blocked thread.
					Task.Run(Function() CheckIfLicenseIsValid()).Wait()
					MessageBox.Show(owner, If(mLicenzaOK, "Licence granted", "Licence refused"), frm.Text)
				End If
			End Using
		End Sub

	End Class

End Namespace
