''' <summary>
''' A concrete ComboBoxComponerNombreBase whose memento is keyed by its own class name, so every
''' instance shares one INI section. When WPF raises Initialized, the handler restores the saved
''' state; the items already exist by then because the base constructor loads them. Memento converts
''' between the live control and a ComboBoxMemento. CaretakerMemento reads or writes that memento
''' through a new ComboBoxComponerNombreCaretaker on each access.
''' </summary>
Public Class ComboBoxComponerNombreCentro
    Inherits ComboBoxComponerNombreBase
    Public Sub New()
        MyBase.New
    End Sub
    Private Sub Combo_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        CaretakerRestaurarMemento()
    End Sub
    Public Overrides Property Memento As ComboBoxMemento
        Get

            Dim comboBoxCNVO As New ComboBoxMemento

            comboBoxCNVO.ClaveMemento = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name         'Usar siempre el nombre de la clase para que no sea más de una
            comboBoxCNVO.IsEditable = MyBase.IsEditable
            comboBoxCNVO.IsReadOnly = MyBase.IsReadOnly
            comboBoxCNVO.SelectedIndex = SelectedIndex
            comboBoxCNVO.TextoSelectedItem = ZTextoSelectedItem

            Return comboBoxCNVO

        End Get
        Set(value As ComboBoxMemento)
            ' A null memento leaves the control untouched. Order matters: setting SelectedIndex
            ' runs the base selection handler, so a stored 0 becomes -1, and an index above 0
            ' saves before the text is applied.
            If value Is Nothing Then Exit Property

            MyBase.IsEditable = value.IsEditable
            MyBase.IsReadOnly = value.IsReadOnly
            SelectedIndex = value.SelectedIndex
            ZTextoSelectedItem = value.TextoSelectedItem

        End Set
    End Property
    Public Overrides Property CaretakerMemento As ComboBoxMemento
        Get
            Dim comboBoxComponerNombreCaretaker As New ComboBoxComponerNombreCaretaker

            'Usar siempre el nombre de la clase para que no sea más de una memoria
            Dim strClaveMemento As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Return comboBoxComponerNombreCaretaker.LeerDatosDeIni(strClaveMemento)
        End Get
        Set(value As ComboBoxMemento)

            Dim comboBoxComponerNombreCaretaker As New ComboBoxComponerNombreCaretaker
            comboBoxComponerNombreCaretaker.GuardarDatosEnIni(value)

        End Set
    End Property
End Class
