''' <summary>
''' Checks that key code 43 moves a month/year date string forward by one month.
''' </summary>
Public Class DataHoraTests

    <Fact>
    Public Sub ChangeDate_MaisAvancaUmMesNoFormatoMesAno()
        Dim tecla As Short = 43 ' "+"
        Assert.Equal(DataHora.DateToString(#4/1/2015#, True),
                     DataHora.ChangeDate(DataHora.DateToString(#3/1/2015#, True), tecla, True))
    End Sub

End Class
