''' <summary>
''' Clase "FormatoFechaMemento"
''' Su finalidad es almacenar las propiedades del control en un objeto Memento para 
''' ser gurdado o recuperado posteriormente del archivo INI
''' </summary>
Public Class FormatoFechaMemento
    ''' <summary>
    ''' INI section under which the two combo states are stored.
    ''' </summary>
    Public Property ClaveMemento As String

    ''' <summary>
    ''' Uno and Dos describe two combos. Each keeps editable, read-only, selected index and
    ''' text.
    ''' </summary>
    Public Property UnoIsEditable As Boolean
    Public Property UnoIsReadOnly As Boolean
    Public Property UnoSelectedIndex As Integer
    Public Property UnoTextoSelectedItem As String

    Public Property DosIsEditable As Boolean
    Public Property DosIsReadOnly As Boolean
    Public Property DosSelectedIndex As Integer
    Public Property DosTextoSelectedItem As String

    Public Shared Function CreateNew() As FormatoFechaMemento
        Return New FormatoFechaMemento
    End Function

End Class
