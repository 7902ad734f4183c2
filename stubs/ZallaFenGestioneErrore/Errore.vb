' Stand-in for the maker's own error library, which is not to be had. It records each error as
' one line of GestioneERRORE.log in the temp folder and answers "S", so that the caller goes on
' (only "N" stops a caller).
Public Module Errore
    Public ReadOnly FileLog As String = IO.Path.Combine(IO.Path.GetTempPath(), "GestioneERRORE.log")

    Public Function GestioneERRORE(Numero As Long, Descrizione As String, Origine As String, Avviso As Boolean) As String
        IO.File.AppendAllText(FileLog, Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & Origine & vbTab & Numero & vbTab & Replace(Descrizione, vbLf, " ") & vbLf)
        Return "S"
    End Function
End Module
