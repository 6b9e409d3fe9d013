' Holds a reference date together with values derived from it, all computed in one place whenever
' the date is assigned through the constructor or the Data property, so the read-only properties
' only return cached fields.
Namespace Validate
Friend Class Competencia

    Private _dtCompetencia As Date
    Private _dtCompetenciaUltimoDia As Date
    Private _dtCompetenciaMesSeguinte As Date
    Private _competenciaAnoMes As Integer
    Private _competenciaAno As Short
    ''' <summary>
    ''' Every derived field comes from the value DataHora.DiaUm returns, not from the raw argument,
    ''' so DataMesSeguinte is exactly one calendar month after Data and all fields stay consistent
    ''' with each other.
    ''' </summary>
    Private Sub SetDtCompetencia(ByVal dtCompetencia As Date)
        _dtCompetencia = DataHora.DiaUm(dtCompetencia)
        _dtCompetenciaUltimoDia = DataHora.DiaUltimo(_dtCompetencia)
        _dtCompetenciaMesSeguinte = _dtCompetencia.AddMonths(1)
        _competenciaAnoMes = DataHora.AnoMes(_dtCompetencia)
        _competenciaAno = Year(_dtCompetencia)
    End Sub

    ''' <summary>
    ''' Leaves every field at its default, Date.MinValue or zero, until Data is set, because
    ''' SetDtCompetencia is never called here.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal dtCompetencia As Date)
        SetDtCompetencia(dtCompetencia)
    End Sub

    Public Property Data As Date
        Get
            Return _dtCompetencia
        End Get
        Set(value As Date)
            SetDtCompetencia(value)
        End Set
    End Property

    Public ReadOnly Property DataUltimoDia As Date
        Get
            Return _dtCompetenciaUltimoDia
        End Get
    End Property

    Public ReadOnly Property DataMesSeguinte As Date
        Get
            Return _dtCompetenciaMesSeguinte
        End Get
    End Property

    Public ReadOnly Property AnoMes As Integer
        Get
            Return _competenciaAnoMes
        End Get
    End Property

    Public ReadOnly Property Ano As Short
        Get
            Return _competenciaAno
        End Get
    End Property

End Class
End Namespace
