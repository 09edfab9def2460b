' At startup, checks that the company INI under common application data exists and loads its
' SETTSEDATA entries into the TSE_ values. It then validates them by data source type before
' running FrmMain. Every failed check shows the same error box and ends the process with exit code
' 0, so the form only starts with the required values filled.
Imports System.IO

Friend NotInheritable Class Program
	Private Sub New()
	End Sub

	<STAThread>
	Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        'Ini laden
        Dim PfadINI As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Example Vendor\Example Vendor Kassensoftware 6.0\Firmen.ini"
		If File.Exists(PfadINI) = False Then MessageBox.Show("Es wurden keine, oder ungültige Parameter übergeben. Die Datenbereitstellung kann nicht gestartet werden.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error) : Environment.Exit(0)
		' Must be set before the reads below, because WertLesen returns empty for an empty path.
		myIni.Pfad = PfadINI

		TSE_DSName = myIni.WertLesen("SETTSEDATA", "DSName")
		TSE_DSDate = myIni.WertLesen("SETTSEDATA", "DSDate")
		TSE_Type = myIni.WertLesen("SETTSEDATA", "Type")
		TSE_FileName = myIni.WertLesen("SETTSEDATA", "FileName")
		TSE_Server = myIni.WertLesen("SETTSEDATA", "Server")
		TSE_DBName = myIni.WertLesen("SETTSEDATA", "DBName")
		TSE_User = myIni.WertLesen("SETTSEDATA", "User")
		TSE_PWD = myIni.WertLesen("SETTSEDATA", "PWD")
		' Auth is the only value read with a default, "0", used when the key is absent.
		TSE_Auth = myIni.WertLesen("SETTSEDATA", "Auth", "0")

		If TSE_DSName = "" Or TSE_DSDate = "" Then MessageBox.Show("Es wurden keine, oder ungültige Parameter übergeben. Die Datenbereitstellung kann nicht gestartet werden.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error) : Environment.Exit(0)
		' Type must be "Access" or "SQL". Access requires FileName, and SQL requires Server,
		' DBName and User, while PWD may stay empty.
		If TSE_Type = "Access" Then
			If TSE_FileName = "" Then MessageBox.Show("Es wurden keine, oder ungültige Parameter übergeben. Die Datenbereitstellung kann nicht gestartet werden.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error) : Environment.Exit(0)
		ElseIf TSE_Type = "SQL" Then
			If TSE_Server = "" Or TSE_DBName = "" Or TSE_User = "" Then MessageBox.Show("Es wurden keine, oder ungültige Parameter übergeben. Die Datenbereitstellung kann nicht gestartet werden.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error) : Environment.Exit(0)
		Else
			MessageBox.Show("Es wurden keine, oder ungültige Parameter übergeben. Die Datenbereitstellung kann nicht gestartet werden.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Environment.Exit(0)
		End If

		Application.Run(New FrmMain)
	End Sub
End Class
