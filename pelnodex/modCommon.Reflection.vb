Namespace pelnodexModCommon

    Partial Public Module modCommon

        ''' <summary>
        ''' Loads dllFileName from the program's folder (BasePath) and returns a new instance of its
        ''' public class named className, which the callers use late-bound; Nothing when the file has
        ''' no such class.
        ''' </summary>
        Public Function DllReflection(ByVal dllFileName As String, ByVal className As String) As Object
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(System.IO.Path.Combine(BasePath, dllFileName))
            For Each t As Type In asm.GetExportedTypes()
                If t.Name = className Then Return Activator.CreateInstance(t)
            Next
            Return Nothing
        End Function

    End Module

End Namespace
