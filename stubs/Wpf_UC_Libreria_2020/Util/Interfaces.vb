' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: small shared interfaces.
Imports System.ComponentModel

Namespace Util.Interfaces

    ''' <summary>A job that can say whether it may run, and run.</summary>
    Public Interface ICommandSencilla
        Event CanExecuteChanged As EventHandler
        Function CanExecute() As Boolean
        Sub ExecuteTrabajo()
    End Interface

    ''' <summary>Base of view models: per-property errors (INotifyDataErrorInfo).</summary>
    Public MustInherit Class ImplementacionINotifyDataErrorInfo
        Implements INotifyDataErrorInfo, IDisposable

        Private ReadOnly errores As New Dictionary(Of String, List(Of String))

        Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

        Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
            Get
                Return errores.Count > 0
            End Get
        End Property

        Public Function GetErrors(propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
            Return If(errores.ContainsKey(If(propertyName, String.Empty)), errores(If(propertyName, String.Empty)), Nothing)
        End Function

        Protected Overridable Sub Dispose(disposing As Boolean)
            errores.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Namespace
