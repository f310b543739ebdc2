Imports System.Windows.Forms

' The console keeps its state in shared modules, so its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The console's settings and a new database, made the way the console itself makes them.
Public Module TestDatabase
    ''' <summary>Loads the settings as the console does at its start, with the tests' folder as the program folder and a new user folder.</summary>
    Private ReadOnly m_ShippedSettings As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditConsole.settings.shipped.xml"))

    Public Function LoadSettings() As String
        ' Each test starts from the settings file as it ships, whatever an earlier test saved.
        File.WriteAllText(CR.CR.GetConfigFile(), m_ShippedSettings)
        Dim userFolder As String = Path.Combine(Path.GetTempPath(), "auditcon" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(userFolder, "Queries/Mine"))
        AuditConsole.UserSettings.LoadUserSettings()
        AuditConsole.UserSettings.AppBase = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        AuditConsole.UserSettings.UserBase = userFolder
        Return userFolder
    End Function

    ''' <summary>A new Jet database made by the console's create-database dialog; it becomes the settings' connection, which is returned.</summary>
    Public Function NewJetDatabase() As String
        Dim file As String = Path.Combine(LoadSettings(), "audit.mdb")
        Dim connection As String = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & file & "';User ID=Admin;Password=;"
        Dim create As New AuditConsole.frmCreateDataBase
        create.FirstTime = True
        create.DBTypeToCreate = AuditConsole.CreateDatabase.DB_Type.Jet
        create.JetFileName = file
        create.Connection = connection
        Assert.Equal(DialogResult.OK, create.ShowDialog())
        AuditConsole.UserSettings.DataBaseConnection = connection
        ' The asset count of the licence check is the new database's: none yet.
        AuditConsole.Utils.CurrentAssetTotal = 0
        Return connection
    End Function
End Module
