' Test helper: the program answers its users through message boxes, which block a test under Xvfb.
' Dialogs.Answer runs an action while a timer on the same thread closes every message box that
' opens, and returns the texts that the boxes showed.
Public Module Dialogs

    Public Function Answer(action As Action, Optional reply As DialogResult = DialogResult.OK) As List(Of String)
        Dim shown As New List(Of String)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If f.GetType().Name = "MessageBoxForm" Then
                            Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                            shown.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                            f.DialogResult = reply
                            f.Close()
                        End If
                    Next
                End Sub
            closer.Start()
            action()
        End Using
        Return shown
    End Function

    ''' <summary>
    ''' Runs an action while a timer closes every open-file dialog that opens with reply; the dialog
    ''' keeps the file name that was set in it before.
    ''' </summary>
    Public Sub WithFileDialog(action As Action, reply As DialogResult)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(d) d.GetType().Name = "DialogForm").ToList()
                        f.DialogResult = reply
                        f.Close()
                    Next
                End Sub
            closer.Start()
            action()
        End Using
    End Sub

    ''' <summary>
    ''' Runs an action while a timer answers every open-file dialog that opens through its Open
    ''' button (closing the dialog's form is a cancel under Mono); the file set in it must exist.
    ''' </summary>
    Public Sub WithFileOpened(action As Action)
        Using opener As New Timer With {.Interval = 100}
            AddHandler opener.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(d) d.GetType().Name = "DialogForm").ToList()
                        CType(f.AcceptButton, Button).PerformClick()
                    Next
                End Sub
            opener.Start()
            action()
        End Using
    End Sub

End Module
