' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: folder picker, message window, converter.
Imports System.Globalization

''' <summary>A folder path: a text box (ZText) and a button that browses for the folder.</summary>
Public Class UC_OpenFolder2021
    Inherits UserControl

    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZText), GetType(String), GetType(UC_OpenFolder2021),
        New FrameworkPropertyMetadata(String.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf ZTextCambiado))
    Public Shared ReadOnly ZTextChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZTextChanged), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2021))

    ''' <summary>Title of the folder dialog.</summary>
    Public Property TituloVentana As String = String.Empty

    Public Sub New()
        Dim texto As New TextBox With {.VerticalContentAlignment = VerticalAlignment.Center}
        texto.SetBinding(TextBox.TextProperty, New Binding(NameOf(ZText)) With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        Dim boton As New Button With {.Content = "...", .Padding = New Thickness(6, 0, 6, 0), .Margin = New Thickness(2, 0, 0, 0)}
        AddHandler boton.Click, Sub() ElegirCarpeta()
        DockPanel.SetDock(boton, Dock.Right)
        Dim panel As New DockPanel
        panel.Children.Add(boton)
        panel.Children.Add(texto)
        Content = panel
        ' The content alignments apply to the text, so the box and button fill the control.
        texto.SetBinding(TextBox.HorizontalContentAlignmentProperty, New Binding(NameOf(HorizontalContentAlignment)) With {.Source = Me})
        Template = New ControlTemplate(GetType(UC_OpenFolder2021)) With {.VisualTree = New FrameworkElementFactory(GetType(ContentPresenter))}
    End Sub

    Public Property ZText As String
        Get
            Return CStr(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            SetValue(ZTextProperty, value)
        End Set
    End Property

    Public Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZTextChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZTextChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Private Shared Sub ZTextCambiado(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim control = DirectCast(d, UC_OpenFolder2021)
        control.RaiseEvent(New RoutedEventArgs(ZTextChangedEvent, control))
    End Sub

    Private Sub ElegirCarpeta()
        Dim dialogo As New Microsoft.Win32.OpenFolderDialog With {.Title = TituloVentana}
        If IO.Directory.Exists(ZText) Then dialogo.InitialDirectory = ZText
        If dialogo.ShowDialog() = True Then ZText = dialogo.FolderName
    End Sub
End Class

''' <summary>A modal window showing a header and a long text.</summary>
Public Class WindowMuestraMensaje
    Inherits Window

    Private ReadOnly cabecera As New TextBlock With {.FontWeight = FontWeights.Bold, .FontSize = 16, .Margin = New Thickness(8)}
    Private ReadOnly mensaje As New TextBox With {.IsReadOnly = True, .TextWrapping = TextWrapping.Wrap, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .Margin = New Thickness(8, 0, 8, 0)}

    Public Sub New()
        Width = 600
        Height = 450
        WindowStartupLocation = WindowStartupLocation.CenterOwner
        Dim cerrar As New Button With {.Content = "Cerrar", .IsCancel = True, .IsDefault = True, .Width = 80, .Margin = New Thickness(8), .HorizontalAlignment = HorizontalAlignment.Right}
        AddHandler cerrar.Click, Sub() Close()
        DockPanel.SetDock(cabecera, Dock.Top)
        DockPanel.SetDock(cerrar, Dock.Bottom)
        Dim panel As New DockPanel
        panel.Children.Add(cabecera)
        panel.Children.Add(cerrar)
        panel.Children.Add(mensaje)
        Content = panel
    End Sub

    Public Property ZCabecera As String
        Get
            Return cabecera.Text
        End Get
        Set(value As String)
            cabecera.Text = value
            Title = value
        End Set
    End Property

    Public Property ZMensaje As String
        Get
            Return mensaje.Text
        End Get
        Set(value As String)
            mensaje.Text = value
        End Set
    End Property
End Class

''' <summary>Multiplies a number by the converter parameter.</summary>
Public Class RatioConstParameterConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return System.Convert.ToDouble(value, culture) * System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return System.Convert.ToDouble(value, culture) / System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
    End Function
End Class
