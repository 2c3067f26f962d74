''' <summary>
''' Clase "CopiaDeSeguridadMemento"
''' Su finalidad es almacenar las propiedades del control en un objeto Memento para 
''' ser guardado o recuperado posteriormente del archivo INI
''' </summary>
Public Class CopiaDeSeguridadMemento
    ''' <summary>
    ''' Section name used in the INI file for this memento.
    ''' </summary>
    Public Property ClaveMemento As String
    Public Property CheckBoxHacerCopiasDeSeguridad As Boolean
    Public Property DirectorioDondeSeHaceLaCopia As String

    ''' <summary>
    ''' Starts with empty strings and False, so a fresh memento never holds Nothing.
    ''' </summary>
    Public Sub New()
        ClaveMemento = String.Empty
        CheckBoxHacerCopiasDeSeguridad = False
        DirectorioDondeSeHaceLaCopia = String.Empty
    End Sub

    Public Shared Function CreateNew() As CopiaDeSeguridadMemento
        Return New CopiaDeSeguridadMemento
    End Function

End Class
