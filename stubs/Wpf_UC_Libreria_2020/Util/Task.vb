' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: state shared by background jobs.
Imports System.Threading
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros

Namespace Util.Task

    ''' <summary>What a background job carries: progress sink and payload, cancellation, status.</summary>
    Public MustInherit Class VariablesTaskBase

        Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)
        Public Property TokenCancelacion As CancellationToken
        Public Property TaskStatus As System.Threading.Tasks.TaskStatus = System.Threading.Tasks.TaskStatus.Created
        Public Property IsBusy As Boolean

        ''' <summary>Payload reused for each progress report.</summary>
        Protected ProcentajeEvent As New PorcentajeRealizadoEventArgs()

        ''' <summary>Text of the current progress step.</summary>
        Protected campoPorcentajeTextoInformacion As String = String.Empty

    End Class

End Namespace
