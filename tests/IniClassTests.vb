''' <summary>
''' Checks IniClass on one temporary file in a single sequence. Reads check that section and key
''' names match regardless of case, that spaces around keys and values are trimmed, and that
''' defaults apply. Writes update existing keys and add new keys and sections. Deleting a key and
''' then a section is checked against the whole file text.
''' </summary>
Public Class IniClassTests

    <Fact>
    Public Sub ReadsWritesAndDeletesThroughKernel32()
        Dim Ini As New Syrinex.X1.SetTSEData.IniClass With {.Pfad = Path.GetTempFileName()}
        File.WriteAllText(Ini.Pfad, "[Other]" & vbCrLf & "A=1" & vbCrLf & vbCrLf & "[SETTSEDATA]" & vbCrLf & " dsname = Firma Müller " & vbCrLf & "PWD=" & vbCrLf)

        Assert.Equal("Firma Müller", Ini.WertLesen("settsedata", "DSName", "x"))
        ' A key that is present with an empty value returns the empty string, not the default.
        Assert.Equal("", Ini.WertLesen("SETTSEDATA", "PWD", "x"))
        Assert.Equal("0", Ini.WertLesen("SETTSEDATA", "Auth", "0"))
        Assert.Equal("0", Ini.WertLesen("Missing", "DSName", "0"))

        Ini.WertSchreiben("SETTSEDATA", "DSName", "Neu")
        Ini.WertSchreiben("SETTSEDATA", "Type", "SQL")
        Ini.WertSchreiben("New", "Key", "Value")
        Assert.Equal("Neu", Ini.WertLesen("SETTSEDATA", "DSName"))
        Assert.Equal("SQL", Ini.WertLesen("SETTSEDATA", "Type"))
        Assert.Equal("Value", Ini.WertLesen("New", "Key"))

        Ini.SchlüsselLöschen("SETTSEDATA", "PWD")
        Assert.Equal("x", Ini.WertLesen("SETTSEDATA", "PWD", "x"))

        Ini.SektionLöschen("SETTSEDATA")
        Assert.Equal("[Other]" & vbCrLf & "A=1" & vbCrLf & vbCrLf & "[New]" & vbCrLf & "Key=Value" & vbCrLf, File.ReadAllText(Ini.Pfad))
    End Sub

End Class
