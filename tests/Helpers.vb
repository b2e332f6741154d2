Imports System.Reflection
Imports _700_55

' Form1 keeps one VB file number and one settings folder a window: its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers

    ''' <summary>Form1 created and shown as the program does, with a settings folder of its own.</summary>
    Function ShowForm(Optional folder As String = Nothing) As Form1
        Dim form As New Form1
        form.g_AppFolder = If(folder, Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
        form.Show()
        Return form
    End Function

    ''' <summary>Calls a control's protected On... method, as a user's double-click or key press does.</summary>
    Sub Raise(control As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Function KeyPassed(box As Control, key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        Raise(box, "OnKeyPress", e)
        Return Not e.Handled
    End Function

    Function ReadLines(file As String) As String()
        Return System.IO.File.ReadAllLines(file).Select(Function(l) l.Trim(""""c)).ToArray()
    End Function

End Module

''' <summary>A test class that gets its own shown Form1, disposed after each test.</summary>
Public MustInherit Class ShownForm
    Implements IDisposable

    Protected ReadOnly Form As Form1 = ShowForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

End Class

''' <summary>
''' Answers every modal dialog that opens while it is in use, from a WinForms timer that runs inside
''' the modal loop: a file dialog gets fileName in its name box (the one that shows no filter) and its Save/Open button, any other is closed.
''' Seen holds "caption: text" of each.
''' </summary>
Class Dialogs
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly _Timer As New Timer With {.Interval = 100}

    Public Sub New(Optional fileName As String = "", Optional onTick As Action = Nothing)
        AddHandler _Timer.Tick,
            Sub()
                If onTick IsNot Nothing Then onTick()
                For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                    Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    Seen.Add(dialog.Text & ": " & If(text Is Nothing, "", text.GetValue(dialog)))
                    Dim buttons = dialog.Controls.OfType(Of Button)()
                    If buttons.Any(Function(b) b.Text = "Save" OrElse b.Text = "Open") Then
                        dialog.Controls.OfType(Of ComboBox)().First(Function(c) Not c.Text.Contains("*")).Text = fileName
                        buttons.First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                    Else
                        dialog.Close()
                    End If
                Next
            End Sub
        _Timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Timer.Dispose()
    End Sub

End Class
