' An abstract base for view models that adds a one-shot disposal guard on top of
' ImplementacionINotifyDataErrorInfo.
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

Public MustInherit Class ModeloVistaBase
    Inherits ImplementacionINotifyDataErrorInfo

#Region "IDisposable pattern ======================================================================================================"
    Private _disposedValue As Boolean

    ''' <summary>
    ''' Only the first call reaches the base, and it always passes True, whatever disposing says.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then

            Me._disposedValue = True
            MyBase.Dispose(True)

        End If
    End Sub
#End Region

End Class
