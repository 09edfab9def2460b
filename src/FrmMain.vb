' Copies a fixed set of tables from an Access file or a SQL Server database into one in-memory
' DataSet, then saves that DataSet as an XML file that carries its own schema. Load opens a
' connection built from the GlobalVars settings. It then fills the DataSet table by table through
' AddTableToDataSet and closes the connection. Save As is enabled only after a complete import.
' The DataSet is created when the form loads and is shared by the import and save steps, so Load
' must succeed before Save As has anything to write. Every close of the form calls the shared
' IniClass with the section name SETTSEDATA.
Imports System.Data.OleDb
Imports System.ComponentModel

Public Class FrmMain

    ''' <summary>
    ''' Created anew on each OpenConnection call and kept open across the whole import;
    ''' CmdLoad_Click closes it once the table loop ends, whatever the result.
    ''' </summary>
    Private Conn As OleDbConnection
    ''' <summary>
    ''' Built once in FrmMain_Load and filled in place by every AddTableToDataSet call. It is never
    ''' cleared, so a second import would fill into tables that already hold rows.
    ''' </summary>
    Private DS As DataSet

    ''' <summary>
    ''' Builds the connection string from the GlobalVars settings and opens it, returning True on
    ''' success. On any open error it shows the provider's message and returns False, leaving Conn
    ''' unopened.
    ''' </summary>
    Private Function OpenConnection() As Boolean

        ' A new connection object replaces any earlier one on each call; Conn stays Nothing until
        ' this first runs.
        Conn = New OleDbConnection()
        ' Only the exact value "Access" selects the Jet provider with TSE_FileName as the database
        ' file; any other value, including an empty one, goes to the SQL Server branch.
        If TSE_Type = "Access" Then
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TSE_FileName & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Else
            ' TSE_Auth "0" means a SQL login with TSE_User and TSE_PWD. Any other value, empty
            ' included, uses Windows integrated security, and the user and password settings are
            ' not used.
            If TSE_Auth = "0" Then
                Conn.ConnectionString = "Provider=sqloledb;Data Source=" & TSE_Server & ";Initial Catalog=" & TSE_DBName & ";User Id=" & TSE_User & ";Password=" & TSE_PWD & ";"
            Else
                Conn.ConnectionString = "Provider=sqloledb;Data Source=" & TSE_Server & ";Initial Catalog=" & TSE_DBName & ";Integrated Security=SSPI;"
            End If
        End If

        Try
            ' Opening here, before the adapters run, means each Fill finds the connection already
            ' open and leaves it open, so all tables are read over this one connection.
            Conn.Open()
            Return True
        Catch ex As Exception
            ' ex.Message is shown exactly as the provider returns it, so the user sees the
            ' database's own reason for the failure.
            MessageBox.Show("Es konnte keine Verbindung mit der Datenbank hergestellt werden." & vbNewLine & vbNewLine _
                & "Fehlermeldung:" & vbNewLine _
                & ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads every row and column of the named table into DS under the same table name, creating
    ''' that DataTable on the first fill. The name goes into the query text as written, so it must
    ''' be a name the database accepts unquoted. Any exception is swallowed and turned into False,
    ''' so the caller learns only that the table failed, not why.
    ''' </summary>
    Private Function AddTableToDataSet(TableName As String) As Boolean

        Try
            ' Select * keeps every column under its database name, and that name becomes the
            ' column name in the saved XML.
            Dim dataAdapter As New OleDbDataAdapter("Select * FROM " & TableName, Conn)
            dataAdapter.Fill(DS, TableName)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills DS from a fixed list of 31 tables in this order and stops at the first failure. It
    ''' then shows a message naming that table and returns False. Tables read before the failure
    ''' stay in DS. True comes back only when all 31 were read. To add a table, copy one block and
    ''' change both the name in the call and the name in its message.
    ''' </summary>
    Private Function ImportTSEData() As Boolean

        If AddTableToDataSet("tbArtikel") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikel' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelBestellung") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelBestellung' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelBestellungDetail") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelBestellungDetail' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelLagerProtokoll") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelLagerProtokoll' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelLieferanten") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelLieferanten' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelPreisProtokoll") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelPreisProtokoll' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelSerienNummern") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelSerienNummern' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelWarenEingang") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelWarenEingang' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbArtikelWarenEingangSerienNummern") = False Then
            MessageBox.Show("Die Tabelle 'tbArtikelWarenEingangSerienNummern' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbBuchung") = False Then
            MessageBox.Show("Die Tabelle 'tbBuchung' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbBuchungDetail") = False Then
            MessageBox.Show("Die Tabelle 'tbBuchungDetail' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbDatevKonten") = False Then
            MessageBox.Show("Die Tabelle 'tbDatevKonten' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbFirmenDaten") = False Then
            MessageBox.Show("Die Tabelle 'tbFirmenDaten' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbGutscheine") = False Then
            MessageBox.Show("Die Tabelle 'tbGutscheine' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbKassenAbschluss") = False Then
            MessageBox.Show("Die Tabelle 'tbKassenAbschluss' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbKunden") = False Then
            MessageBox.Show("Die Tabelle 'tbKunden' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbKundenAnsprechPartner") = False Then
            MessageBox.Show("Die Tabelle 'tbKundenAnsprechPartner' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbKundenLieferAdressen") = False Then
            MessageBox.Show("Die Tabelle 'tbKundenLieferAdressen' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbKundenNotiz") = False Then
            MessageBox.Show("Die Tabelle 'tbKundenNotiz' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbLieferanten") = False Then
            MessageBox.Show("Die Tabelle 'tbLieferanten' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbMahnTexte") = False Then
            MessageBox.Show("Die Tabelle 'tbMahnTexte' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbPersonal") = False Then
            MessageBox.Show("Die Tabelle 'tbPersonal' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbPreisAktion") = False Then
            MessageBox.Show("Die Tabelle 'tbPreisAktion' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbPreisAktionDetail") = False Then
            MessageBox.Show("Die Tabelle 'tbPreisAktionDetail' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbProtokoll") = False Then
            MessageBox.Show("Die Tabelle 'tbProtokoll' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbRechte") = False Then
            MessageBox.Show("Die Tabelle 'tbRechte' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbShortCut") = False Then
            MessageBox.Show("Die Tabelle 'tbShortCut' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbShortCutGroup") = False Then
            MessageBox.Show("Die Tabelle 'tbShortCutGroup' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbStornos") = False Then
            MessageBox.Show("Die Tabelle 'tbStornos' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbTextBausteine") = False Then
            MessageBox.Show("Die Tabelle 'tbTextBausteine' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If AddTableToDataSet("tbZahlArten") = False Then
            MessageBox.Show("Die Tabelle 'tbZahlArten' konnte nicht in die TSE Bereitstellung übertragen werden." & vbNewLine _
                & "Sollte dieses Problem weiterhin bestehen, kontaktieren Sie bitte den Support der Vallanex GmbH.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' Reached only when every table above filled without error; CmdLoad_Click uses this result
        ' to decide whether saving is allowed.
        Return True

    End Function

    ''' <summary>
    ''' Runs the whole import. When the connection fails, nothing on the form changes, so the user
    ''' can press Load again.
    ''' </summary>
    Private Sub CmdLoad_Click(sender As Object, e As EventArgs) Handles CmdLoad.Click

        If OpenConnection() = True Then

            ' The control box and Cancel are turned off while tables load, so the form cannot be
            ' closed mid-import; both come back afterwards whatever the outcome.
            Me.ControlBox = False
            CmdCancel.Enabled = False
            ' Load is not re-enabled anywhere in this form, so an import runs at most once per
            ' form instance and DS is never filled twice. After a failed import, the user can only
            ' cancel.
            CmdLoad.Enabled = False

            If ImportTSEData() Then
                ' Save As becomes available only after all 31 tables were read, so a partly filled
                ' DS is never offered for saving.
                CmdSaveAs.Enabled = True
            End If

            ' Closed after the loop on both outcomes. DS keeps the rows already read, because a
            ' DataSet holds its data without the connection.
            Conn.Close()

            Me.ControlBox = True
            CmdCancel.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Shows the data-set name and creates the empty DataSet named from the two GlobalVars values;
    ''' for example, TSE_DSName "Shop" and TSE_DSDate "X" give "Shop_X". These values must be set
    ''' before the form loads.
    ''' </summary>
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LblDSName.Text = TSE_DSName

        DS = New DataSet()
        DS.DataSetName = TSE_DSName & "_" & TSE_DSDate

    End Sub

    ''' <summary>
    ''' Closing here still raises Closing, so the INI call in FrmMain_Closing also runs on cancel.
    ''' </summary>
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click

        Close()

    End Sub

    ''' <summary>
    ''' Offers a file name built like the DataSet name plus the .tsede extension, for example
    ''' "Shop_X.tsede", and writes DS there as XML. Nothing happens if the dialog is cancelled.
    ''' </summary>
    Private Sub CmdSaveAs_Click(sender As Object, e As EventArgs) Handles CmdSaveAs.Click

        Dim TmpSaveFileDialog As New SaveFileDialog
        TmpSaveFileDialog.Title = "Datenbereitstellung speichern"
        TmpSaveFileDialog.Filter = "TSEDE Datei|*.tsede"
        TmpSaveFileDialog.FileName = TSE_DSName & "_" & TSE_DSDate & ".tsede"

        If TmpSaveFileDialog.ShowDialog() = DialogResult.OK Then

            ' Disabled during the write so a second click cannot start another save. It is turned
            ' back on after a failure so the user can pick another path.
            CmdSaveAs.Enabled = False

            Try

                ' WriteSchema puts the table structure and column types inline ahead of the rows,
                ' so ReadXml can rebuild the same tables without a separate schema file.
                DS.WriteXml(TmpSaveFileDialog.FileName, XmlWriteMode.WriteSchema)

                MessageBox.Show("Ihre Datenbereitstellung wurde erfolgreich gespeichert.", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' A successful save ends the form, which in turn raises FrmMain_Closing.
                Close()

            Catch ex As Exception
                MessageBox.Show("Es ist ein Fehler beim speichern Ihrer Datei aufgetreten." & vbNewLine & vbNewLine _
                    & "Fehlermeldung:" & vbNewLine _
                    & ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            CmdSaveAs.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Runs on every way the form closes (Cancel, after a save, or the title-bar button) and calls
    ''' SektionLöschen on the shared myIni with the section name SETTSEDATA.
    ''' </summary>
    Private Sub FrmMain_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        myIni.SektionLöschen("SETTSEDATA")
    End Sub

End Class
