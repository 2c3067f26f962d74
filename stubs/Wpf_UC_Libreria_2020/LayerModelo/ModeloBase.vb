' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: base of the model classes.
Imports System.ComponentModel

Namespace LayerModelo

    <Serializable>
    Public MustInherit Class ModeloBase
        Implements INotifyPropertyChanged, IDisposable

        <NonSerialized>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public ReadOnly Property IsDisposed As Boolean

        Protected Sub OnPropertyChanged(nombrePropiedad As String)
            OnPropertyChanged(New PropertyChangedEventArgs(nombrePropiedad))
        End Sub

        Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
            RaiseEvent PropertyChanged(Me, e)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            _IsDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Namespace
