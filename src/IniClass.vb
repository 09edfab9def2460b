' Wraps the Windows ANSI profile-string API to read, write and delete entries in the INI file
' named by Pfad, so Pfad must be assigned before any call. Reads and section deletes need the file
' itself to exist. Writes and key deletes only need its folder, so they can create the file. When
' a check fails, a method silently does nothing.
Option Explicit On

Imports System.IO

Public Class IniClass
	Public Pfad As String   'Pfad auf die INI-Datei

	Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	' LPStr passes Nothing as a null pointer, also under Mono; SchlüsselLöschen needs that.
	Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Integer

	''' <summary>
	''' Binds the same export as WritePrivateProfileString but passes key and value as 0, meaning
	''' null pointers, which makes the API remove the whole section.
	''' </summary>
	Private Declare Ansi Function DeletePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal Section As String, ByVal NoKey As Integer, ByVal NoSetting As Integer, ByVal FileName As String) As Integer

	'Wert lesen
	Public Function WertLesen(Sektion As String, Schlüssel As String, Optional Standardwert As String = "", Optional BufferSize As Integer = 1024) As String
		Dim Ergebnis As Integer
		Dim Puffer As String

		' With no path or no file, the result is empty, not Standardwert.
		If Me.Pfad = "" Then Return ""
		If File.Exists(Me.Pfad) = False Then Return ""

		Puffer = Space(BufferSize)

		' The API returns the count of characters copied, without the terminator, so Left strips
		' the space padding: "abc" read into 1024 spaces returns 3 and yields "abc". Longer values
		' come back cut to BufferSize - 1 characters.
		Ergebnis = GetPrivateProfileString(Sektion, Schlüssel, Standardwert, Puffer, BufferSize, Me.Pfad)
		Return Left(Puffer, Ergebnis)
	End Function

	'Wert schreiben
	Public Sub WertSchreiben(Sektion As String, Schlüssel As String, Wert As String)
		If Me.Pfad = "" Then Exit Sub
		If Directory.Exists(Path.GetDirectoryName(Me.Pfad)) = False Then Exit Sub

		WritePrivateProfileString(Sektion, Schlüssel, Wert, Me.Pfad)
	End Sub

	'Schlüssel löschen
	Public Sub SchlüsselLöschen(Sektion As String, Schlüssel As String)
		If Me.Pfad = "" Then Exit Sub
		If Directory.Exists(Path.GetDirectoryName(Me.Pfad)) = False Then Exit Sub

		WritePrivateProfileString(Sektion, Schlüssel, Nothing, Me.Pfad)
	End Sub

	'Sektion löschen
	Public Sub SektionLöschen(Sektion As String)
		If Me.Pfad = "" Then Exit Sub
		If File.Exists(Me.Pfad) = False Then Exit Sub

		DeletePrivateProfileSection(Sektion, 0, 0, Me.Pfad)
	End Sub

End Class
