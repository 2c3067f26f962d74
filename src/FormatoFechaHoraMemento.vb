''' <summary>
''' Clase "FormatoFechaHoraMemento"
''' Su finalidad es almacenar las propiedades del control en un objeto Memento para 
''' ser gurdado o recuperado posteriormente del archivo INI
''' </summary>
Public Class FormatoFechaHoraMemento
    ''' <summary>
    ''' INI section used by FormatoFechaHoraCaretaker.
    ''' </summary>
    Public Property ClaveMemento As String

    ''' <summary>
    ''' State of the first combo. The Dos properties hold the second.
    ''' </summary>
    Public Property UnoIsEditable As Boolean
    Public Property UnoIsReadOnly As Boolean
    Public Property UnoSelectedIndex As Integer
    Public Property UnoTextoSelectedItem As String

    Public Property DosIsEditable As Boolean
    Public Property DosIsReadOnly As Boolean
    Public Property DosSelectedIndex As Integer
    Public Property DosTextoSelectedItem As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Same as New. Strings start as Nothing until set or read from the INI file.
    ''' </summary>
    Public Shared Function CreateNew() As FormatoFechaHoraMemento
        Return New FormatoFechaHoraMemento
    End Function

End Class
