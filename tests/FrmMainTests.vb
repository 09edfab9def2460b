Imports Syrinex.X1.SetTSEData

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance for every test, so each test gets its own temporary folder, ini file
''' and database from New and loses them in Dispose. The TSE_ settings and myIni are shared by all
''' tests, which is why the assembly turns off parallel test runs.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    ''' <summary>
    ''' The field initializer runs before New, so the random folder already exists when New writes
    ''' the ini file and database into it.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>
    ''' Sets the settings as Program.Main reads them from the SETTSEDATA section of Firmen.ini.
    ''' </summary>
    Public Sub New()
        myIni.Pfad = Path.Combine(Folder, "Firmen.ini")
        ' The ini file has another section before SETTSEDATA so that the tests can check that
        ' closing the form removes only SETTSEDATA.
        File.WriteAllText(myIni.Pfad, "[Other]" & vbCrLf & "A=1" & vbCrLf & "[SETTSEDATA]" & vbCrLf & "DSName=Firma Müller" & vbCrLf)
        TSE_DSName = "Firma Müller"
        TSE_DSDate = "20261215"
        TSE_Type = "Access"
        TSE_FileName = Path.Combine(Folder, "kasse.db")
        TSE_Auth = "0"
        ' The script path is relative, so it is resolved against the test process's working
        ' directory. Running it creates kasse.db, because the sqlite3 command-line tool creates a
        ' missing database file.
        Sqlite(".read kasse.sql")
    End Sub

    Private Shared Sub Sqlite(Command As String)
        ' The file name and the command are each wrapped in double quotes as single arguments, so
        ' a command that itself contains a double quote would split the argument.
        Process.Start(New ProcessStartInfo("sqlite3", """" & TSE_FileName & """ """ & Command & """") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub OpensWithResourcesAndCloseRemovesSettings()
        Using Frm As New FrmMain
            Frm.Show()
            Assert.Equal("Firma Müller", Frm.LblDSName.Text)
            Assert.NotEmpty(Frm.Label1.Text)
            Assert.NotNull(Frm.PictureBox1.Image)
            Assert.NotNull(Frm.Icon)
            ' Cancel closes and disposes the form, so the Dispose at End Using finds it already
            ' disposed.
            Frm.CmdCancel.PerformClick()
            Assert.True(Frm.IsDisposed)
        End Using
        Assert.Equal("[Other]" & vbCrLf & "A=1" & vbCrLf, File.ReadAllText(myIni.Pfad))
    End Sub

    ''' <summary>
    ''' Loads, saves through the dialog and reads the file back; returns it.
    ''' </summary>
    Private Function LoadAndSave() As DataSet
        Dim Saved As String = Path.Combine(Folder, "out.tsede")
        Using Frm As New FrmMain
            Frm.Show()
            Frm.CmdLoad.PerformClick()
            Assert.True(Frm.CmdSaveAs.Enabled)
            Assert.False(Frm.CmdLoad.Enabled)
            Dim Answered As Answer = Answer.During(AddressOf Frm.CmdSaveAs.PerformClick, Saved)
            ' The suggested name is DSName and DSDate joined by an underscore, followed by the
            ' .tsede extension.
            Assert.Equal("Firma Müller_20261215.tsede", Answered.Suggested)
            Assert.Equal({"Ihre Datenbereitstellung wurde erfolgreich gespeichert."}, Answered.Messages)
            Assert.True(Frm.IsDisposed)
        End Using
        Assert.Equal("[Other]" & vbCrLf & "A=1" & vbCrLf, File.ReadAllText(myIni.Pfad))
        Dim Read As New DataSet()
        Read.ReadXml(Saved)
        Assert.Equal("Firma Müller_20261215", Read.DataSetName)
        ' These counts depend on kasse.sql, which fills 31 tables with two rows each.
        Assert.Equal(31, Read.Tables.Count)
        Assert.All(Read.Tables.Cast(Of DataTable), Sub(t) Assert.Equal(2, t.Rows.Count))
        ' ReadXml would infer untyped columns as String, so getting Integer and DateTime back
        ' shows that the saved file carries its schema.
        Assert.Equal(GetType(Integer), Read.Tables("tbBuchung").Columns("ID").DataType)
        Assert.Equal(GetType(DateTime), Read.Tables("tbBuchung").Columns("Datum").DataType)
        Return Read
    End Function

    <Fact>
    Public Sub AccessFileLoadsAndSaves()
        Dim Read As DataSet = LoadAndSave()
        Assert.Equal("Firma Müller", Read.Tables("tbFirmenDaten").Rows(0)("Name"))
    End Sub

    <Fact>
    Public Sub SqlServerLoginLoadsAndSaves()
        ' The SQL type with a login goes through the OleDb connection to the MariaDB ODBC driver
        ' with this user and password.
        TSE_Type = "SQL"
        TSE_Server = "localhost"
        TSE_DBName = "kasse"
        TSE_User = "kasse"
        TSE_PWD = "kasse"
        Dim Read As DataSet = LoadAndSave()
        ' The expected value is parsed with the invariant culture so that the decimal separator
        ' does not depend on the machine's culture.
        Assert.Equal(Decimal.Parse("2.50", Globalization.CultureInfo.InvariantCulture), Read.Tables("tbArtikel").Rows(0)("Preis"))
    End Sub

    <Fact>
    Public Sub SqlServerAccountOfTheRunningUserLoads()
        TSE_Type = "SQL"
        TSE_Server = "localhost"
        TSE_DBName = "kasse"
        ' Auth "1" takes the socket path, which logs in as the running user's account. The test
        ' only loads and does not save.
        TSE_Auth = "1"
        Using Frm As New FrmMain
            Frm.Show()
            Frm.CmdLoad.PerformClick()
            Assert.True(Frm.CmdSaveAs.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MissingFileShowsConnectionError()
        ' The connection sets NoCreat, so opening a missing file fails instead of creating an
        ' empty database.
        TSE_FileName = Path.Combine(Folder, "missing.db")
        Using Frm As New FrmMain
            Frm.Show()
            Dim Answered As Answer = Answer.During(AddressOf Frm.CmdLoad.PerformClick)
            Assert.StartsWith("Es konnte keine Verbindung mit der Datenbank hergestellt werden.", Answered.Messages.Single())
            Assert.True(Frm.CmdLoad.Enabled)
            Assert.False(Frm.CmdSaveAs.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MissingTableKeepsSavingDisabled()
        ' The table is dropped before the form loads, so loading fails on that table by name.
        Sqlite("DROP TABLE tbKunden")
        Using Frm As New FrmMain
            Frm.Show()
            Dim Answered As Answer = Answer.During(AddressOf Frm.CmdLoad.PerformClick)
            Assert.StartsWith("Die Tabelle 'tbKunden' konnte nicht", Answered.Messages.Single())
            Assert.False(Frm.CmdSaveAs.Enabled)
            Assert.True(Frm.CmdCancel.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FailedWriteCanBeRetriedAndCancelChangesNothing()
        Using Frm As New FrmMain
            Frm.Show()
            Frm.CmdLoad.PerformClick()
            ' Writing under /proc fails, so the error box appears and saving stays enabled for a
            ' retry.
            Dim Answered As Answer = Answer.During(AddressOf Frm.CmdSaveAs.PerformClick, "/proc/out.tsede")
            Assert.StartsWith("Es ist ein Fehler beim speichern Ihrer Datei aufgetreten.", Answered.Messages.Single())
            Assert.True(Frm.CmdSaveAs.Enabled)
            ' With no SaveTo, the dialog is cancelled, so no box appears and the form stays open.
            Answered = Answer.During(AddressOf Frm.CmdSaveAs.PerformClick)
            Assert.Empty(Answered.Messages)
            Assert.False(Frm.IsDisposed)
            Assert.True(Frm.CmdSaveAs.Enabled)
        End Using
    End Sub

End Class
