Imports Syrinex.X1.SetTSEData

Public Class ProgramTests

    <Fact>
    Public Sub MainOpensTheWindowWithTheSettingsOfFirmenIni()
        ' Program.Main reads Firmen.ini from this fixed folder under common application data, so
        ' the test writes the file there. The file is not deleted afterwards.
        Dim Ini As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Example Vendor", "Example Vendor Kassensoftware 6.0", "Firmen.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(Ini))
        File.WriteAllText(Ini, "[Other]" & vbCrLf & "A=1" & vbCrLf & "[SETTSEDATA]" & vbCrLf & "DSName=Firma Müller" & vbCrLf & "DSDate=20261215" & vbCrLf & "Type=Access" & vbCrLf & "FileName=kasse.db" & vbCrLf)
        Dim Shown As String = Nothing
        Using Ticks As New Timer With {.Interval = 300}
            ' Program.Main does not return while the window is open, so a timer on this thread
            ' records the title and label and then closes the form.
            AddHandler Ticks.Tick, Sub()
                                       Dim Frm As FrmMain = Application.OpenForms.OfType(Of FrmMain).Single()
                                       Shown = Frm.Text & ": " & Frm.LblDSName.Text
                                       Frm.Close()
                                   End Sub
            Ticks.Start()
            Program.Main()
        End Using
        Assert.Equal("Datenbereitstellung erzeugen: Firma Müller", Shown)
        ' Closing the window removes the SETTSEDATA section and keeps the other section.
        Assert.Equal("[Other]" & vbCrLf & "A=1" & vbCrLf, File.ReadAllText(Ini))
    End Sub

End Class
