Imports System.IO

Namespace Validate
''' <summary>
''' Execution log: a text file in the user's local application data folder
''' (Validate/Validate.log), appended to by every run.
''' </summary>
Friend Class LogExecucao

    Friend Shared ReadOnly Caminho As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Validate", "Validate.log")

    Private _arquivo As StreamWriter

    ''' <summary>
    ''' Opens the file for appending; an already open log is kept as it is.
    ''' </summary>
    Public Sub Abrir()
        If _arquivo IsNot Nothing Then Return
        Directory.CreateDirectory(Path.GetDirectoryName(Caminho))
        _arquivo = New StreamWriter(Caminho, True) With {.AutoFlush = True}
    End Sub

    ''' <summary>
    ''' Appends one line, prefixed with the local date and time when comDataHora is True. Lines
    ''' written while the log is closed are dropped.
    ''' </summary>
    Public Sub WriteLine(ByVal texto As String, ByVal comDataHora As Boolean)
        If _arquivo Is Nothing Then Return
        If comDataHora Then
            texto = String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}", Date.Now, texto)
        End If
        _arquivo.WriteLine(texto)
    End Sub

    ''' <summary>
    ''' Closes the file; excluirArquivo True also deletes it.
    ''' </summary>
    Public Sub TerminateLog(ByVal excluirArquivo As Boolean)
        If _arquivo IsNot Nothing Then
            _arquivo.Close()
            _arquivo = Nothing
        End If
        If excluirArquivo Then
            File.Delete(Caminho)
        End If
    End Sub

End Class
End Namespace
