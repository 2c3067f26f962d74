' A standalone, non-editable WPF ComboBox offering three case options for a file extension, with
' its own memento plumbing instead of inheriting ComboBoxComponerNombreBase. The constructor fills
' the list, selects the first entry and restores the state stored under this class's name. It then
' forces IsEditable and IsReadOnly to False, whatever was stored. Selection changes and loss of
' focus raise the bubbling ZValueChanged routed event, but raising it saves nothing. The state is
' persisted only when CaretakerGuardarMemento is called from outside.
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Public Class ComboBoxComponerNombreFicheroExtension
    Inherits ComboBox

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ComboBoxComponerNombreFicheroExtension))
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub ZOnZValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
    Public Sub New()
        MyBase.New
        CargaItems()
        ' Restoring runs inside the constructor, before any XAML-set properties, so a failure
        ' reading the INI makes construction throw.
        CaretakerRestaurarMemento()

        IsEditable = False
        IsReadOnly = False
    End Sub
    Private Sub CargaItems()

        IsEditable = False
        IsReadOnly = False

        HorizontalAlignment = HorizontalAlignment.Stretch
        VerticalAlignment = VerticalAlignment.Stretch

        Me.Items.Add("No cambiar")
        Me.Items.Add("Minúsculas")
        Me.Items.Add("Mayúsculas")
        ' Starting at index 0 means that a missing INI entry, which defaults SelectedIndex to 0,
        ' leaves the same first entry chosen.
        Me.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Marking LostFocus handled keeps ancestors' ordinary LostFocus handlers from seeing it.
    ''' </summary>
    Private Sub ComboBoxHeredado_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus

        ZOnZValueChanged()
        e.Handled = True

    End Sub
    Private Sub ComboBoxHeredado_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles Me.SelectionChanged

        ' This runs for the constructor's own selection changes as well as for the user's.
        ZOnZValueChanged()
        e.Handled = False

    End Sub
    ''' <summary>
    ''' Rellena el componente, visualmente, con el texto indicado.
    ''' </summary>
    ''' <remarks>
    ''' Si paso el valor "manalagos" y tengo en Items el mismo valor pero con la primera mayúscula,
    ''' el control marca la entrada en la lista, pero VISUALMENTE muestra el valor "manalagos".
    ''' Si el valor no está en la lista, no lo añade a la lista, simplemente lo muestra
    ''' </remarks>
    Public Property ZTextoSelectedItem() As String
        Get
            If SelectedItem IsNot Nothing Then
                Return CStr(Me.SelectedValue)
            Else
                Return Me.Text
            End If
        End Get
        Set(value As String)

            ' The setter does nothing unless an item is already selected and the value is
            ' non-blank. The comparison ignores case, so "mayúsculas" matches "Mayúsculas".
            If Me.SelectedValue IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(value) Then

                    Dim intId As Integer
                    Dim found As Boolean = False
                    For intId = 0 To Me.Items.Count - 1 Step 1
                        Dim itemString As String = CStr(Me.Items(intId))
                        If String.Equals(itemString.ToLower, value.ToLower) Then
                            found = True
                            Exit For
                        End If
                    Next intId
                    If found Then
                        ' On a match, the given text itself is assigned to SelectedValue, not the
                        ' matched item or its index.
                        Me.SelectedValue = value
                    Else
                        Text = value
                    End If
                End If
            End If
        End Set
    End Property

    Public Property Memento As ComboBoxMemento
        Get

            Dim comboBoxCNVO As New ComboBoxMemento

            ' Using the class name as key means every instance of this control shares one INI
            ' section.
            comboBoxCNVO.ClaveMemento = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name         'Usar siempre el nombre de la clase para que no sea más de una
            comboBoxCNVO.IsEditable = MyBase.IsEditable
            comboBoxCNVO.IsReadOnly = MyBase.IsReadOnly
            comboBoxCNVO.SelectedIndex = SelectedIndex
            comboBoxCNVO.TextoSelectedItem = ZTextoSelectedItem

            Return comboBoxCNVO

        End Get
        Set(value As ComboBoxMemento)
            If value Is Nothing Then Exit Property

            MyBase.IsEditable = value.IsEditable
            MyBase.IsReadOnly = value.IsReadOnly
            SelectedIndex = value.SelectedIndex
            ZTextoSelectedItem = value.TextoSelectedItem

        End Set
    End Property
    ''' <summary>
    ''' Each get reads the INI afresh and each set writes it at once; nothing is cached.
    ''' </summary>
    Public Property CaretakerMemento As ComboBoxMemento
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

    Public Sub CaretakerGuardarMemento()
        CaretakerMemento = Memento
    End Sub
    Public Sub CaretakerRestaurarMemento()
        Memento = CaretakerMemento
    End Sub
End Class
