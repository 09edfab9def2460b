Imports System.Reflection

''' <summary>
''' Answers the boxes and the save dialog that FrmMain opens while an action runs, from a timer on
''' the test's thread, as a person would: a box is read and closed, the dialog's suggested name is
''' read and the dialog is answered with SaveTo, or cancelled when SaveTo is Nothing.
''' </summary>
Friend Class Answer

    Public ReadOnly Messages As New List(Of String)
    Public Suggested As String
    Private ReadOnly SaveTo As String

    Private Sub New(SaveTo As String)
        Me.SaveTo = SaveTo
    End Sub

    Public Shared Function During(Action As Action, Optional SaveTo As String = Nothing) As Answer
        Dim Result As New Answer(SaveTo)
        Using Ticks As New Timer With {.Interval = 300}
            AddHandler Ticks.Tick, AddressOf Result.Tick
            Ticks.Start()
            Action()
        End Using
        Return Result
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Mono's message box keeps its text in this field.
            Dim Text As FieldInfo = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If Text IsNot Nothing Then
                Messages.Add(CStr(Text.GetValue(Box)))
                Box.Close()
            ElseIf Box.AcceptButton IsNot Nothing Then
                Dim Name As ComboBox = Controls(Box).OfType(Of ComboBox).First(Function(c) c.Text.EndsWith(".tsede"))
                Suggested = Name.Text
                If SaveTo Is Nothing Then
                    Box.CancelButton.PerformClick()
                Else
                    Name.Text = SaveTo
                    Box.AcceptButton.PerformClick()
                End If
            End If
        Next
    End Sub

    Private Shared Function Controls(Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) Controls(c).Prepend(c))
    End Function

End Class
