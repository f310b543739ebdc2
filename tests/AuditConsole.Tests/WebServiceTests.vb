' These tests drive the console's registration, upgrade and internet-check code against a
' WebServicesServer that each test creates in a Using block and that is disposed when the test
' ends. Each test first calls TestDatabase.LoadSettings, so it starts from the shipped settings
' and a new user folder. The Answers and Dialogs helpers run the code that opens a form and then
' fill in or dismiss each form as it appears. Results are read back from the server, from files on
' disk and from the forms' own state.
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports AuditConsole

' Registration, updates and the internet check, against the web-services stand-in started for
' each test on 127.0.0.1.
Public Class WebServiceTests
    <Fact>
    Public Sub RegistrationFromThePromptArrivesAtTheServerOncePerMachine()
        TestDatabase.LoadSettings()
        ' The lock object's LockFile path is checked after the prompt, to show that the prompt
        ' wrote it.
        Using server As New WebServicesServer(), lock As New DemoLockAbsent()
            ' The first-run prompt and Support > Registration both go through Utils.Registration.
            Dim prompts As Integer = Answers.Answer(Sub() Utils.Registration(),
                                                    Answers.With(Of frmRegistration)(Sub(f)
                                                                                         f.txtName.Text = "Ada Tester"
                                                                                         f.txtEmail.Text = "ada@example.invalid"
                                                                                         f.txtCountry.Text = "Norway"
                                                                                         f.btnOK.PerformClick()
                                                                                     End Sub))
            ' The test waits up to 20000 ms for the server to store the registration. If nothing
            ' arrives, stored is Nothing and NotNull fails.
            Dim stored As XElement = server.WaitForRegistration(20000)

            Assert.Equal(1, prompts)
            Assert.NotNull(stored)
            Assert.Equal("Ada Tester", CStr(stored.Element("Registrant")))
            Assert.Equal("ada@example.invalid", CStr(stored.Element("EmailAddress")))
            Assert.Equal("Norway", CStr(stored.Element("Country")))
            ' The prompt left the demo lock behind, so the machine is not asked again.
            Assert.True(File.Exists(lock.LockFile))
            ' With the lock file present, a second Registration call must show no form. Any form
            ' that did appear would be cancelled and counted, which would fail the 0.
            Assert.Equal(0, Dialogs.CloseEach(Of frmRegistration)(Sub() Utils.Registration(), DialogResult.Cancel))
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationNeedsANameAndAnEmailAddress()
        TestDatabase.LoadSettings()
        ' The stored name and email are cleared so the form opens empty and its OK button starts
        ' disabled.
        UserSettings.Reg_Name = ""
        UserSettings.Reg_Email = ""
        Using f As New frmRegistration
            f.Show()
            Assert.False(f.btnOK.Enabled)
            f.txtName.Text = "Ada Tester"
            ' A name with a malformed address still leaves OK disabled; only the well-formed
            ' address below enables it.
            f.txtEmail.Text = "not an address"
            Assert.False(f.btnOK.Enabled)
            f.txtEmail.Text = "ada@example.invalid"
            Assert.True(f.btnOK.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CheckForUpdatesFindsTheRunningVersionUpToDate()
        TestDatabase.LoadSettings()
        Using server As New WebServicesServer()
            ' The shipped data file names this build's version.
            Assert.Equal(frmUpgrade.eUpgradeStatus.NoneAvailable, New frmUpgrade().Status)
        End Using
    End Sub

    <Fact>
    Public Sub ANewerReleaseOnTheServerIsOfferedAndItsSetupDownloads()
        TestDatabase.LoadSettings()
        Dim setup As Byte() = System.Text.Encoding.ASCII.GetBytes("setup program of release 9.1")
        Using server As New WebServicesServer()
            ' Publishing a higher version together with setup bytes makes the frmUpgrade below
            ' report DownloadReady.
            server.Publish("9.1.0.0", "2026-11-01", setup)
            Dim upgrade As New frmUpgrade
            Assert.Equal(frmUpgrade.eUpgradeStatus.DownloadReady, upgrade.Status)

            Dim offered As String = Nothing
            Answers.Answer(Sub() upgrade.ShowDialog(),
                           Answers.With(Of frmUpgrade)(Sub(f)
                                                           offered = f.lblVersions.Text
                                                           ' Cancel closes the offer without installing
                                                           ' anything, so Installing must stay False.
                                                           f.btnCancel.PerformClick()
                                                       End Sub))
            Assert.Contains("New version: 9.1.0.0", offered)
            Assert.False(upgrade.Installing)

            ' The download the offer's button makes, into the file it then starts.
            Dim target As String = Path.Combine(server.Store, "downloaded.exe")
            Dim download As New frmDownloadFile
            download.FileName = "AuditConsoleSetup_9.1.0.0.exe"
            download.FilePath = target
            ' frmDownloadFile fetches the named setup into FilePath, and the bytes must equal
            ' exactly those that were published.
            download.ShowDialog()
            Assert.Equal(setup, File.ReadAllBytes(target))
        End Using
    End Sub

    <Fact>
    Public Sub WithTheServerStoppedTheConsoleFindsNoConnectionAndGoesOn()
        TestDatabase.LoadSettings()
        Using server As New WebServicesServer()
            Assert.True(Utils.InternetOK())
            ' Once the server is stopped, the same check must return False, and frmUpgrade reports
            ' NoServerConnection instead of failing.
            server.Stop()

            Assert.False(Utils.InternetOK())
            Assert.Equal(frmUpgrade.eUpgradeStatus.NoServerConnection, New frmUpgrade().Status)
        End Using
    End Sub
End Class
