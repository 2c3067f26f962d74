''' <summary>
''' Interface que soportan los controles ComboBox que pretenden usar el patrón Memento
''' </summary>
''' <remarks>
''' Este patrón lo tiene que aplicar al menos los ComboBox que son validables, se me ha opcionado
''' que si una propiedad depende de un "patrón Memento", que se forcen a que lo tengan todos los controles
''' que soportan la interface asociada.
''' </remarks>
Public Interface IComboBoxMemento
    ''' <summary>
    ''' The ClaveMemento key identifies which stored state belongs to this combo box.
    ''' </summary>
    Property ClaveMemento As String
    Property IsEditable As Boolean
    Property IsReadOnly As Boolean
    ''' <summary>
    ''' Together with the editable and read-only flags, these two members form the state that is
    ''' saved and restored.
    ''' </summary>
    Property SelectedIndex As Integer

    Property TextoSelectedItem As String
End Interface
