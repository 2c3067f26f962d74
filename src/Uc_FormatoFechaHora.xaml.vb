' A WPF user control with two linked drop-downs: the first picks a date-part order and the second
' lists the concrete date/time patterns for that order. Changing the first combo rebuilds the
' second combo's list, and each selection change in the second combo raises the bubbling routed
' event ZValueChanged so containers can react. ZTextoSelectedItem and ZFormatoFechaHora read or
' set the chosen pattern. The Memento and CaretakerMemento properties capture both combos' state
' and hand it to a caretaker object for storage, and stored state is reapplied once when the
' control is initialized.
Option Strict On
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class Uc_FormatoFechaHora : Inherits UserControl

#Region "CONSTANTES"

    ''' <summary>
    ''' These display strings are both the first combo's items and the keys matched in
    ''' CargaItemsComboFormatoEspecificoFechaHora, so changing one text means changing the matching
    ''' Case too.
    ''' </summary>
    Protected Friend Const FECHA_AÑO_MES_DIA As String = "Año Mes Día"
    Protected Friend Const FECHA_MES_DIA_AÑO As String = "Mes Día Año"
    Protected Friend Const FECHA_DIA_MES_AÑO As String = "Día Mes Año"

#End Region

    Public Sub New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order matters: the first combo is filled and selected before the second list is built,
    ''' and the saved state is restored last so it overrides the default selections.
    ''' </summary>
    Private Sub Uc_FormatoFechaHora_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        CargaItemsComboFormatoFechaHora()
        CargaItemsComboFormatoEspecificoFechaHora()
        ZCaretakerRestaurarMemento()
    End Sub

#Region "EVENTOS PROPIOS"

    ' Define el evento personalizado ZValueChanged de tipo RoutedEvent
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
                           EventManager.RegisterRoutedEvent("ZValueChanged",
                                                             RoutingStrategy.Bubble,
                                                             GetType(RoutedEventHandler),
                                                             GetType(Uc_FormatoFechaHora))

    ' Provide CLR accessors for the event
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers are stored by the WPF routed event system rather than a delegate field, so
            ' the empty RaiseEvent block is not used; the event is raised only through
            ' ZOnValueChanged.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    ' This method raises the ZValueChanged event
    Protected Sub ZOnValueChanged()
        ' Because the event was registered with RoutingStrategy.Bubble, it travels from this
        ' control up through its ancestors in the element tree.
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

#End Region

#Region "PROPIEDADES AUXILIARES"

    Private Sub CargaItemsComboFormatoFechaHora()

        ComboFormatoFechaHora.IsEditable = False
        ComboFormatoFechaHora.IsReadOnly = False
        ComboFormatoFechaHora.HorizontalAlignment = HorizontalAlignment.Stretch
        ComboFormatoFechaHora.VerticalAlignment = VerticalAlignment.Stretch

        ' Clearing first means repeated calls leave exactly three items rather than appending
        ' duplicates.
        ComboFormatoFechaHora.Items.Clear() ' parche
        ComboFormatoFechaHora.Items.Add(FECHA_AÑO_MES_DIA)
        ComboFormatoFechaHora.Items.Add(FECHA_MES_DIA_AÑO)
        ComboFormatoFechaHora.Items.Add(FECHA_DIA_MES_AÑO)

        ' Setting the index raises SelectionChanged, which in turn builds the second combo's list
        ' for the first format family.
        ComboFormatoFechaHora.SelectedIndex = 0

    End Sub

    Private Sub ComboFormatoFechaHora_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboFormatoFechaHora.SelectionChanged

        CargaItemsComboFormatoEspecificoFechaHora()

        ' Marking the inner combo's routed SelectionChanged as handled keeps it from bubbling out
        ' of the user control, so outer code sees only ZValueChanged.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the pattern list according to the first combo's choice and selects a default
    ''' pattern. Clearing and reselecting raise the second combo's SelectionChanged, so one call can
    ''' raise ZValueChanged more than once.
    ''' </summary>
    Protected Friend Sub CargaItemsComboFormatoEspecificoFechaHora()

        ComboFormatoEspecificoFechaHora.IsEditable = False
        ComboFormatoEspecificoFechaHora.IsReadOnly = False
        ComboFormatoEspecificoFechaHora.HorizontalAlignment = HorizontalAlignment.Stretch
        ComboFormatoEspecificoFechaHora.VerticalAlignment = VerticalAlignment.Stretch

        Dim miOpcionSeleccionada As String
        ' With string items and no SelectedValuePath, SelectedValue is the selected string itself.
        ' When nothing is selected, the combo's Text is used instead.
        If ComboFormatoFechaHora.SelectedItem IsNot Nothing Then
            miOpcionSeleccionada = CStr(ComboFormatoFechaHora.SelectedValue)
        Else : miOpcionSeleccionada = ComboFormatoFechaHora.Text
        End If

        ' Each family gets the same 20-item layout: for each separator (dash, dot, underscore,
        ' none) a short-year date, long-year date, and both with time, followed by four time-only
        ' patterns. Saved indices depend on this order.
        Select Case miOpcionSeleccionada

            Case FECHA_AÑO_MES_DIA
                ComboFormatoEspecificoFechaHora.Items.Clear()

                ComboFormatoEspecificoFechaHora.Items.Add("aa-MM-dd")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaa-MM-dd")
                ComboFormatoEspecificoFechaHora.Items.Add("aa-MM-dd-hh-mm-ss")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaa-MM-dd-hh-mm-ss")

                ComboFormatoEspecificoFechaHora.Items.Add("aa.MM.dd")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaa.MM.dd")
                ComboFormatoEspecificoFechaHora.Items.Add("aa.MM.dd.hh.mm.ss")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaa.MM.dd.hh.mm.ss")

                ComboFormatoEspecificoFechaHora.Items.Add("aa_MM_dd")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaa_MM_dd")
                ComboFormatoEspecificoFechaHora.Items.Add("aa_MM_dd_hh_mm_ss")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaa_MM_dd_hh_mm_ss")

                ComboFormatoEspecificoFechaHora.Items.Add("aaMMdd")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaaMMdd")
                ComboFormatoEspecificoFechaHora.Items.Add("aaMMddhhmmss")
                ComboFormatoEspecificoFechaHora.Items.Add("aaaaMMddhhmmss")

                ComboFormatoEspecificoFechaHora.Items.Add("hh-mm-ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hh_mm_ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hh.mm.ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hhmmss")

                ' Index 9 is "aaaa_MM_dd", the long-year underscore pattern. The other two
                ' families default to index 0 instead.
                ComboFormatoEspecificoFechaHora.SelectedIndex = 9

            Case FECHA_MES_DIA_AÑO
                ComboFormatoEspecificoFechaHora.Items.Clear()
                ComboFormatoEspecificoFechaHora.Items.Add("MM-dd-aa")
                ComboFormatoEspecificoFechaHora.Items.Add("MM-dd-aaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("MM-dd-aa-hh-mm-ss")
                ComboFormatoEspecificoFechaHora.Items.Add("MM-dd-aaaa-hh-mm-ss")

                ComboFormatoEspecificoFechaHora.Items.Add("MM.dd.aa")
                ComboFormatoEspecificoFechaHora.Items.Add("MM.dd.aaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("MM.dd.aa.hh.mm.ss")
                ComboFormatoEspecificoFechaHora.Items.Add("MM.dd.aaaa.hh.mm.ss")

                ComboFormatoEspecificoFechaHora.Items.Add("MM_dd_aa")
                ComboFormatoEspecificoFechaHora.Items.Add("MM_dd_aaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("MM_dd_aa_hh_mm_ss")
                ComboFormatoEspecificoFechaHora.Items.Add("MM_dd_aaaa_hh_mm_ss")

                ComboFormatoEspecificoFechaHora.Items.Add("MMddaa")
                ComboFormatoEspecificoFechaHora.Items.Add("MMddaaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("MMddaahhmmss")
                ComboFormatoEspecificoFechaHora.Items.Add("MMddaaaahhmmss")

                ComboFormatoEspecificoFechaHora.Items.Add("hh-mm-ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hh_mm_ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hh.mm.ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hhmmss")

                ComboFormatoEspecificoFechaHora.SelectedIndex = 0

            Case FECHA_DIA_MES_AÑO
                ComboFormatoEspecificoFechaHora.Items.Clear()
                ComboFormatoEspecificoFechaHora.Items.Add("dd-MM-aa")
                ComboFormatoEspecificoFechaHora.Items.Add("dd-MM-aaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("dd-MM-aa-hh-mm-ss")
                ComboFormatoEspecificoFechaHora.Items.Add("dd-MM-aaaa-hh-mm-ss")

                ComboFormatoEspecificoFechaHora.Items.Add("dd.MM.aa")
                ComboFormatoEspecificoFechaHora.Items.Add("dd.MM.aaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("dd.MM.aa.hh.mm.ss")
                ComboFormatoEspecificoFechaHora.Items.Add("dd.MM.aaaa.hh.mm.ss")

                ComboFormatoEspecificoFechaHora.Items.Add("dd_MM_aa")
                ComboFormatoEspecificoFechaHora.Items.Add("dd_MM_aaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("dd_MM_aa_hh_mm_ss")
                ComboFormatoEspecificoFechaHora.Items.Add("dd_MM_aaaa_hh_mm_ss")

                ComboFormatoEspecificoFechaHora.Items.Add("ddMMaa")
                ComboFormatoEspecificoFechaHora.Items.Add("ddMMaaaa")
                ComboFormatoEspecificoFechaHora.Items.Add("ddMMaahhmmss")
                ComboFormatoEspecificoFechaHora.Items.Add("ddMMaaaahhmmss")

                ComboFormatoEspecificoFechaHora.Items.Add("hh-mm-ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hh_mm_ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hh.mm.ss")
                ComboFormatoEspecificoFechaHora.Items.Add("hhmmss")

                ComboFormatoEspecificoFechaHora.SelectedIndex = 0

            ' Any text other than the three constants, including an empty Text when nothing is
            ' selected, ends here with an ArgumentException.
            Case Else
                Throw New ArgumentException("Algo no funciona al cargar los combos de fecha")
        End Select

    End Sub

    ''' <summary>
    ''' This is the single point that turns a pattern choice into the control's public ZValueChanged
    ''' notification.
    ''' </summary>
    Private Sub ComboFormatoEspecificoFechaHora_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboFormatoEspecificoFechaHora.SelectionChanged

        ZOnValueChanged() ' disparador de evento: ZValueChanged

        e.Handled = True
    End Sub

#End Region

#Region "PROPIEDADES"

    ''' <summary>
    ''' An alias for ZTextoSelectedItem. Getting and setting behave exactly as described there.
    ''' </summary>
    Public Property ZFormatoFechaHora As String
        Get

            Return ZTextoSelectedItem
        End Get
        Set(ByVal value As String)
            ZTextoSelectedItem = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the selected pattern string, or the combo's Text when there is no selected item.
    ''' </summary>
    Public Property ZTextoSelectedItem As String
        Get
            Dim miTextoSelectedItem As String

            If ComboFormatoEspecificoFechaHora.SelectedItem IsNot Nothing Then
                miTextoSelectedItem = CStr(ComboFormatoEspecificoFechaHora.SelectedValue)
            Else : miTextoSelectedItem = ComboFormatoEspecificoFechaHora.Text
            End If

            Return miTextoSelectedItem
        End Get
        Set(value As String)
            ' Setting is ignored while the second combo has no selection, and null or whitespace
            ' values are ignored as well.
            If ComboFormatoEspecificoFechaHora.SelectedValue Is Nothing Then Exit Property

            If Not String.IsNullOrWhiteSpace(value) Then
                Dim i As Integer
                Dim existe As Boolean = False

                For i = 0 To ComboFormatoEspecificoFechaHora.Items.Count - 1
                    Dim elemto As String = CStr(ComboFormatoEspecificoFechaHora.Items.Item(i))
                    ' Matching ignores letter case. For example, "AAAA_MM_DD" selects the stored
                    ' "aaaa_MM_dd" item at its own index.
                    If String.Equals(elemto.ToLower, value.ToLower) Then
                        existe = True
                        Exit For
                    End If
                Next

                ' The index i is only meaningful when a match was found. Otherwise the loop leaves
                ' i equal to the item count, and the value is written to Text instead.
                If existe Then
                    ComboFormatoEspecificoFechaHora.SelectedIndex = i
                Else : ComboFormatoEspecificoFechaHora.Text = value
                End If

            End If
        End Set
    End Property

#End Region


#Region "MEMENTO & CARETAKER"

    'GUARDAR Y RECUPERAR ENTRE ESS. DE EJECUCION O SESIONES
    Public Property Memento() As FormatoFechaHoraMemento

        Get

            ' Crear una nueva instancia del Memento llamando al método CreateNew
            Dim miMemento As FormatoFechaHoraMemento = FormatoFechaHoraMemento.CreateNew()

            ' Establecer las partes no visuales del usuario control en el Memento, por ejemplo, las variables internas del control
            miMemento.ClaveMemento = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' ClaveMemento is the declaring type name, "Uc_FormatoFechaHora". CaretakerMemento
            ' reads using the same key, which ties saved and loaded state together.
            miMemento.UnoIsEditable = ComboFormatoFechaHora.IsEditable
            miMemento.UnoIsReadOnly = ComboFormatoFechaHora.IsReadOnly
            miMemento.UnoSelectedIndex = ComboFormatoFechaHora.SelectedIndex
            ' CStr of a missing selection yields Nothing, so the memento can hold a null item text
            ' alongside an index of -1.
            miMemento.UnoTextoSelectedItem = CStr(ComboFormatoFechaHora.SelectedItem)

            miMemento.DosIsEditable = ComboFormatoEspecificoFechaHora.IsEditable
            miMemento.DosIsReadOnly = ComboFormatoEspecificoFechaHora.IsReadOnly
            miMemento.DosSelectedIndex = ComboFormatoEspecificoFechaHora.SelectedIndex
            miMemento.DosTextoSelectedItem = CStr(ComboFormatoEspecificoFechaHora.SelectedItem)

            ' Devolver el Memento generado
            Return miMemento

        End Get

        Set(value As FormatoFechaHoraMemento)
            ' A null memento, such as when the caretaker has nothing stored, leaves the current
            ' state untouched.
            If value Is Nothing Then Exit Property

            ' Restablecer el estado del usuario control utilizando la información guardada en el Memento
            ' por ejemplo, restablecer las variables internas del control con los valores del Memento

            ComboFormatoFechaHora.IsEditable = value.UnoIsEditable
            ComboFormatoFechaHora.IsReadOnly = value.UnoIsReadOnly
            ComboFormatoFechaHora.SelectedIndex = value.UnoSelectedIndex
            ComboFormatoFechaHora.SelectedItem = value.UnoTextoSelectedItem

            ' The second list must be rebuilt for the restored format family before its index and
            ' item are applied. Otherwise they would refer to the previous family's list.
            CargaItemsComboFormatoEspecificoFechaHora()

            ' The index is applied first and then the item text. Both refer to the freshly loaded
            ' 20-item list.
            ComboFormatoEspecificoFechaHora.IsEditable = value.DosIsEditable
            ComboFormatoEspecificoFechaHora.IsReadOnly = value.DosIsReadOnly
            ComboFormatoEspecificoFechaHora.SelectedIndex = value.DosSelectedIndex
            ComboFormatoEspecificoFechaHora.SelectedItem = value.DosTextoSelectedItem

        End Set
    End Property

    ' Propiedad para guardar y recuperar el estado del Memento en el archivo INI
    Public Property CaretakerMemento() As FormatoFechaHoraMemento

        Get

            ' Crear una nueva instancia del Caretaker llamando al constructor por defecto
            Dim caretaker As New FormatoFechaHoraCaretaker()

            ' Leer los datos del Memento desde el archivo INI mediante el Caretaker
            Dim claveMemento As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' Devolver el Memento generado
            Return caretaker.LeerDatosDeIni(claveMemento)
        End Get

        Set(value As FormatoFechaHoraMemento)
            ' Crear una nueva instancia del Caretaker llamando al constructor por defecto
            Dim caretaker As New FormatoFechaHoraCaretaker()

            ' Guardar el Memento en el archivo INI mediante el Caretaker
            caretaker.GuardarDatosEnIni(value)
        End Set
    End Property

    ' Método público para guardar el Memento
    Public Sub ZCaretakerGuardarMemento()
        ' Captures the current combo state and passes it to the caretaker's write method through
        ' the CaretakerMemento setter.
        CaretakerMemento = Memento
    End Sub

    ' Método público para restaurar el Memento
    Public Sub ZCaretakerRestaurarMemento()
        ' Reads the stored memento by type-name key and applies it through the Memento setter,
        ' which also rebuilds the second combo's list.
        Memento = CaretakerMemento
    End Sub

#End Region

End Class
