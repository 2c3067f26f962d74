' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: counters and progress.
Imports System.Text

Namespace Util.Numeros

    ''' <summary>Counts occurrences by key, for the reports the jobs log.</summary>
    Public Class DiccionarioContadores
        Inherits Dictionary(Of String, Integer)

        Public Sub ZSumarUno(clave As String)
            Me(clave) = If(ContainsKey(clave), Me(clave), 0) + 1
        End Sub

        Public Function ZToInforme() As String
            Dim texto As New StringBuilder()
            For Each par In Me
                texto.AppendLine($"{par.Key}: {par.Value}")
            Next
            Return texto.ToString()
        End Function
    End Class

    ''' <summary>Progress report: items done of a total, a text, and the time left estimated from the start.</summary>
    Public Class PorcentajeRealizadoEventArgs
        Inherits EventArgs

        Private ReadOnly inicio As Date = Date.Now

        Public Property Valor100Por100 As Long
        Public Property ValorParcial As Long
        Public Property Identificador As String

        Public ReadOnly Property ProcentajeRealizado As Double
            Get
                Return If(Valor100Por100 <= 0, 0, ValorParcial * 100.0 / Valor100Por100)
            End Get
        End Property

        Public Function TiempoRestanteParaAcabarToString() As String
            If ValorParcial <= 0 OrElse Valor100Por100 <= 0 Then Return "Tiempo restante: calculando..."
            Dim transcurrido = Date.Now - inicio
            Dim restante = TimeSpan.FromTicks(CLng(transcurrido.Ticks * (Valor100Por100 - ValorParcial) / ValorParcial))
            Return $"Tiempo restante: {restante:hh\:mm\:ss}"
        End Function
    End Class

End Namespace
