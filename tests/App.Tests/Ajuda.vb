<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers shared by the tests: the stored login, the log's text and the steps that answer a
''' modal dialog.
''' </summary>
Friend Module Ajuda

    Public Const CpfValido As String = "12345678909"

    ''' <summary>
    ''' Runs the steps one after the other, each on a timer tick of this thread, so they answer a
    ''' modal dialog shown after this call; each step has a timer of its own, since a timer does
    ''' not tick again while its step waits in a message box.
    ''' </summary>
    Public Sub AoExibir(ParamArray passos() As Action)
        If passos.Length = 0 Then Return
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                timer.Dispose()
                AoExibir(passos.Skip(1).ToArray)
                passos(0)()
            End Sub
        timer.Start()
    End Sub

    Public Function Dialogo() As Validate.Validate
        Return Application.OpenForms.OfType(Of Validate.Validate).Single
    End Function

    ''' <summary>
    ''' Stores a login (empty values erase it) and starts a new, empty log.
    ''' </summary>
    Public Sub Preparar(ByVal identificacao As String, ByVal senha As String)
        ValidateHelper.GravarInfosRegistroWindows(identificacao, senha, "")
        MyApp.Log.TerminateLog(True)
        MyApp.InitializeLog()
    End Sub

    Public Function TextoDoLog() As String
        Using leitor As New StreamReader(New FileStream(LogExecucao.Caminho, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return leitor.ReadToEnd
        End Using
    End Function

End Module
