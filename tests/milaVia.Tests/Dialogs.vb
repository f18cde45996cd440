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

End Module
