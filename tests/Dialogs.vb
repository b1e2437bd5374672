Imports System.Windows.Forms

''' <summary>
''' Answers the dialogs a menu item or button opens (message boxes, the folder and file dialogs,
''' the log window) as a user would: a timer on the window's thread, which keeps ticking while a
''' dialog is shown, finds each dialog in turn, notes its caption and text and presses its OK
''' (Accept) or Cancel button, or closes it when it has neither.
''' </summary>
Module Dialogs

    ''' <summary>
    ''' Runs action, pressing OK (True) or Cancel (False) on each dialog it opens, in order (OK when
    ''' the list runs out). Returns "caption: text" of each dialog.
    ''' </summary>
    Function Answer(ByVal action As Action, ParamArray presses() As Boolean) As List(Of String)
        Return Answer(action, Nothing, presses)
    End Function

    ''' <summary>The same, showing look each dialog before it is answered.</summary>
    Function Answer(ByVal action As Action, ByVal look As Action(Of Form), ParamArray presses() As Boolean) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If dialog Is Nothing Then Return
                Dim text = dialog.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                seen.Add(dialog.Text & ": " & If(text Is Nothing, "", text.GetValue(dialog)))
                look?.Invoke(dialog)
                Dim ok = seen.Count > presses.Length OrElse presses(seen.Count - 1)
                Dim button = If(ok, dialog.AcceptButton, dialog.CancelButton)
                If button Is Nothing Then dialog.Close() Else button.PerformClick()
            End Sub
        timer.Start()
        Try
            action()
            Application.DoEvents()
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function

End Module
