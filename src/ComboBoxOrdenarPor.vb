' A drop-down listing the names of LayerModelo.OrdenarFotosPorE that restores its last saved state
' as soon as it is built and exposes the choice as text or as the enum value. Construction fills
' the items, then reads a ComboBoxMemento keyed by the class name from a
' ComboBoxComponerNombreCaretaker and applies it, and then forces the control back to non-editable
' and not read-only. ZValueChanged, a bubbling routed event, is raised only when the control loses
' focus; a selection change alone does not raise it. Saving is left to callers through
' CaretakerGuardarMemento.
Imports System.Windows.Controls
Imports System.Windows
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' Clase "ComboBoxOrdenarPor".
''' Combo personalizado con los criterios de ordenación de las fotos,
''' que guarda y recupera su estado en el archivo INI.

Public Class ComboBoxOrdenarPor
    Inherits ComboBox

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ComboBoxOrdenarPor))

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

        CargaItems()

        ' Runs after CargaItems so the stored index and text refer to loaded items; the restored
        ' IsEditable and IsReadOnly are then overridden by the next two lines.
        CaretakerRestaurarMemento()

        Me.IsEditable = False
        Me.IsReadOnly = False

    End Sub

    Private Sub CargaItems()
        Me.IsEditable = False
        Me.IsReadOnly = False
        Me.HorizontalAlignment = HorizontalAlignment.Stretch
        Me.VerticalAlignment = VerticalAlignment.Stretch
        Me.Items.Clear()
        ' Items are the enum names as strings in GetNames order, so ZValorEnumeracion can parse
        ' any selected item back to a value.
        Dim enumerationType = GetType(LayerModelo.OrdenarFotosPorE)
        For Each item As String In [Enum].GetNames(enumerationType)

            Me.Items.Add(item)
        Next
        Me.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The only place ZValueChanged is raised; LostFocus is then marked handled so it goes no
    ''' further up the tree.
    ''' </summary>
    Private Sub ComboBox_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus

        ZOnZValueChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Selection changes are left to bubble and do not raise ZValueChanged here.
    ''' </summary>
    Private Sub ComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles Me.SelectionChanged
        e.Handled = False
    End Sub

    Public Property ZTextoSelectedItem() As String
        Get
            ' No selection falls back to Text; otherwise the selected value as a string.
            If (Me.SelectedItem Is Nothing) Then
                Return Me.Text
            Else
                Return CStr(Me.SelectedValue)
            End If
        End Get
        Set(value As String)
            ' Nothing selected means the setter has no effect, whatever the value.
            If (Me.SelectedValue Is Nothing) Then
                Return
            End If

            If Not String.IsNullOrWhiteSpace(value) Then
                Dim bolFound As Boolean = False
                ' Compares lowercased strings, so "NONE" matches the item "None", but
                ' SelectedValue is then assigned the value exactly as passed.
                For i As Integer = 0 To Me.Items.Count - 1
                    Dim item As String = CStr(Me.Items(i))
                    If String.Equals(item.ToLower(), value.ToLower()) Then
                        bolFound = True
                        Exit For
                    End If
                Next
                If bolFound Then
                    Me.SelectedValue = value
                Else
                    Me.Text = value
                End If
            End If
        End Set
    End Property

    Public Property ZValorEnumeracion() As LayerModelo.OrdenarFotosPorE
        Get

            Dim strValorSeleccion As String = CStr(Me.SelectedItem)
            Dim enumerationType = GetType(LayerModelo.OrdenarFotosPorE)
            ' An empty selection maps to OrdenarFotosPorE.None rather than reaching Enum.Parse
            ' with Nothing.
            If strValorSeleccion Is Nothing Then
                Return LayerModelo.OrdenarFotosPorE.None
            Else
                Return CType([Enum].Parse(enumerationType, strValorSeleccion), LayerModelo.OrdenarFotosPorE)
            End If
        End Get
        Set(value As LayerModelo.OrdenarFotosPorE)

            ' Selects the item whose text equals the enum name.
            Me.SelectedItem = value.ToString()
        End Set
    End Property

    Public Property Memento() As ComboBoxMemento
        Get
            ' The key is the declaring type's name, "ComboBoxOrdenarPor", matching the key
            ' CaretakerMemento reads, so save and restore use one key.
            Return New ComboBoxMemento With {
                .ClaveMemento = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                .IsEditable = IsEditable,
                .IsReadOnly = IsReadOnly,
                .SelectedIndex = Me.SelectedIndex,
                .TextoSelectedItem = ZTextoSelectedItem
            }
        End Get
        Set(value As ComboBoxMemento)
            If value Is Nothing Then
                Return
            End If
            IsEditable = value.IsEditable
            IsReadOnly = value.IsReadOnly
            ' The index is restored before the text because the text setter needs a selection; a
            ' stored text naming an item then replaces the index's choice.
            Me.SelectedIndex = value.SelectedIndex
            ZTextoSelectedItem = value.TextoSelectedItem
        End Set

    End Property

    Public Property CaretakerMemento() As ComboBoxMemento
        Get
            Dim oCaretaker As New ComboBoxComponerNombreCaretaker()
            ' A new caretaker is created on each access, and the class name is the lookup key
            ' passed to it.
            Dim strClaveMemento As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            'restore values
            Return oCaretaker.LeerDatosDeIni(strClaveMemento)

        End Get
        Set(value As ComboBoxMemento)
            Dim oCaretaker As New ComboBoxComponerNombreCaretaker()
            oCaretaker.GuardarDatosEnIni(value) 'sabe como almacenarlo

        End Set
    End Property

    Public Sub CaretakerGuardarMemento()
        ' Captures the current state through Memento and stores it through the CaretakerMemento
        ' setter.
        CaretakerMemento = Memento ' store values
    End Sub

    Public Sub CaretakerRestaurarMemento()
        ' This is the call the constructor makes; it reads by class key and applies the result,
        ' and a Nothing result leaves the control as CargaItems set it.
        Memento = CaretakerMemento
    End Sub

End Class
