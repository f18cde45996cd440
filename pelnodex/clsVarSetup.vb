Namespace pelnodexVarSetup

    Public Class clsVarSetup

        ''' <summary>
        ''' The program's setup record (WSREC), filled at start-up from SuClient.ini.
        ''' </summary>
        Public Structure SuRec
            Public DBEtc As String
            Public DBDir As String
            Public Setup237 As String
            Public JinryoDir As String
            Public MisDir As String
            Public JaboPer As String
            Public IlbanPer As String
        End Structure

        ''' <summary>
        ''' The setup of one site (WKSREC(saup)), read from the setup table.
        ''' </summary>
        Public Structure SpRec
            Public Yoyangno As String
            Public SYoyangNo As String
            Public kSetup11 As String
        End Structure

    End Class

End Namespace
