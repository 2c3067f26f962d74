Imports System.IO
Imports System.Reflection
Imports System.Windows

Namespace Util.Menus

    ''' <summary>
    ''' Clase de recuperar la Versión de la aplicación y otros datos relacionados con la herramienta
    ''' </summary>
    ''' <remarks>
    ''' <code>
    ''' Ejemplo de uso
    ''' ----------------
    ''' ' ................
    ''' ' En el ejemplo hay un componente del tipo Label (TextBlock)
    '''     Dim nVersion As New GetVersionInfo
    '''     TextBlockEstado.Text = $"Renombrar Imágenes   {nVersion.GetVersionFechaCompilacion}"
    ''' ' ................
    ''' </code>
    ''' </remarks>
    <Serializable>
    Public Class GetVersionInfo
        Implements IDisposable

        ''' <summary>Prorpiedad de solo lectura QUE RECUPERA El titulo de la ventana</summary>
        Public ReadOnly Property TituloVentana As String
        '''<summary>Prorpiedad de solo lectura QUE RECUPERA El nombre del ensamblado</summary>
        Public ReadOnly Property NombreEnsamblado As String
        '''<summary>Prorpiedad de solo lectura QUE RECUPERA El Numero de Version Principal del programa</summary>
        Public ReadOnly Property VersionDosCifras As String
        '''<summary>Prorpiedad de solo lectura QUE RECUPERA La fecha de instalación del programa</summary>
        Public ReadOnly Property FechaCompilacion As String

        '''<summary>
        ''' Constructor 1 sin parametrps
        '''</summary>
        Sub New()
            ' Both constructors reset every field to empty and then fill them all in CalculosNew,
            ' so the two only differ in the title passed in.
            _TituloVentana = String.Empty
            _NombreEnsamblado = String.Empty
            _VersionDosCifras = String.Empty
            _FechaCompilacion = String.Empty
            CalculosNew(String.Empty)
        End Sub

        '''<summary>
        ''' Constructor 2 (Titulo del programa)
        '''</summary>
        ''' <param name="tituloVentana">Texto con El Titulo de la ventana</param>
        Public Sub New(ByVal tituloVentana As String)
            _TituloVentana = String.Empty
            _NombreEnsamblado = String.Empty
            _VersionDosCifras = String.Empty
            _FechaCompilacion = String.Empty
            CalculosNew(tituloVentana)
        End Sub

        '''<summary>
        '''Rutina interna para rellenar las propiedades de la clase
        '''</summary>
        ''' <param name="textoTitulo">Texto con El Titulo de la ventana</param>
        Private Sub CalculosNew(ByVal textoTitulo As String)
            ' Name, title fallback and install date come from the entry assembly (the launched
            ' executable), while the version below comes from the assembly holding this class; the
            ' two differ only if this class is compiled into a separate library.
            Dim thisApp As Assembly = Assembly.GetEntryAssembly()
            Dim infoEnsamblado As FileInfo = New FileInfo(thisApp.Location)
            _NombreEnsamblado = Path.GetFileNameWithoutExtension(infoEnsamblado.Name)
            Dim nVersion As Version = Assembly.GetExecutingAssembly().GetName().Version

            ' A title that is empty or only spaces counts as missing and the assembly file name is
            ' shown instead.
            If String.IsNullOrWhiteSpace(textoTitulo) Then
                _TituloVentana = NombreEnsamblado
            Else
                _TituloVentana = textoTitulo
            End If

            Dim nFecha As DateTime = DateTime.Now

            ' The file time is read as UTC, so the hour shown is UTC rather than local;
            ' DateTime.Now (local) is kept only when the file cannot be found.
            If File.Exists(infoEnsamblado.FullName) Then
                nFecha = File.GetCreationTimeUtc(infoEnsamblado.FullName)
            End If

            ' Fixed layout "yyyy/MM/dd T HH:mm" with zero padding and a trailing space,
            ' independent of the current culture's date format.
            _FechaCompilacion = $"Instalada: {nFecha.Year:0000}/{nFecha.Month:00}/{nFecha.Day:00} T {nFecha.Hour:00}:{nFecha.Minute:00} "

            ' A compile-date attribute on the entry assembly, when present, replaces the install
            ' date, and the prefix switches from "Instalada" to "Compilada" so the title shows
            ' which source was used.
            If Attribute.IsDefined(thisApp, GetType(FechaCompilacionAttribute)) Then
                Dim atributoFechaCompilacion As Attribute = Attribute.GetCustomAttribute(thisApp, GetType(FechaCompilacionAttribute))

                If atributoFechaCompilacion IsNot Nothing And TypeOf atributoFechaCompilacion Is FechaCompilacionAttribute Then
                    nFecha = DirectCast(atributoFechaCompilacion, FechaCompilacionAttribute).FechaDeCompilacion
                    _FechaCompilacion = $"Compilada: {nFecha.Year:0000}/{nFecha.Month:00}/{nFecha.Day:00} T {nFecha.Hour:00}:{nFecha.Minute:00} "
                End If
            End If

            _VersionDosCifras = $"Versión: {nVersion.Major}.{nVersion.Minor}"
        End Sub

        ''' <summary>
        ''' Devuelve todos los datos con el titulo de la ventana
        ''' descripcion de la herramienta, numero de versión y fecha en la que se ha compilado
        ''' </summary>
        ''' <returns>A String</returns>
        Public ReadOnly Property GetNombreVersionFechaCompilacion As String
            Get
                ' Joins the three parts with " - ", e.g. "MyTool - Versión: 1.2 - Compilada:
                ' yyyy/MM/dd T HH:mm " including the trailing space from FechaCompilacion.
                Return $"{TituloVentana} - {VersionDosCifras} - {FechaCompilacion}"
            End Get
        End Property

        ''' <summary>
        ''' Devuelve solo el numero de versión y fecha en la que se ha compilado
        ''' </summary>
        ''' <returns>A String</returns>
        Public ReadOnly Property GetVersionFechaCompilacion As String
            Get
                Return $"{VersionDosCifras} - {FechaCompilacion}"
            End Get
        End Property

        Private _disposedValue As Boolean ' To detect redundant calls
        ''' <summary>
        ''' Comprueba si esta sin destruir (no es útil desde el punto de vista de la clase)
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                ' The flag is set before anything else, so a second Dispose call does nothing.
                _disposedValue = True

                If disposing Then
                    ' dispose managed state (managed objects).
                End If

                ' After Dispose every text property returns Nothing, and the combined properties
                ' then build their text from empty parts.
                _FechaCompilacion = Nothing
                _NombreEnsamblado = Nothing
                _TituloVentana = Nothing
                _VersionDosCifras = Nothing

            End If
        End Sub

        ''' <summary>
        ''' Libera los recursos
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' No finalizer is declared in this class, so this only matters for a derived class
            ' that adds one.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

    ''' <summary>
    ''' Obsolete makes the compiler warn wherever this class is still used.
    ''' </summary>
    <Obsolete>
    Public Class MyUserSettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Sub New()
        End Sub

        ''' <summary>
        ''' User-scoped: each Windows user gets their own saved value, and the default attribute
        ''' supplies the value until Save has stored one.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Left] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WindowLeft() As Double
            Get
                ' The stored value is converted on every read, so a saved value that cannot be
                ' read as a number throws here.
                Return Convert.ToDouble(Me("WindowLeft"))
            End Get
            Set(value As Double)
                Me("WindowLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Top] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WindowTop() As Double
            Get
                Return Convert.ToDouble(Me("WindowTop"))
            End Get
            Set(value As Double)
                Me("WindowTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Width] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WindowWidth() As Double
            Get
                Return Convert.ToDouble(Me("WindowWidth"))
            End Get
            Set(value As Double)
                Me("WindowWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Height] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WindowHeight() As Double
            Get
                Return Convert.ToDouble(Me("WindowHeight"))
            End Get
            Set(value As Double)
                Me("WindowHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [TopMost] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property WindowTopMost() As Boolean
            Get
                Return Convert.ToBoolean(Me("WindowTopMost"))
            End Get
            Set(value As Boolean)
                Me("WindowTopMost") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Background] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("White")>
        Public Property WindowBackgroundColor() As Media.Color
            Get
                Return DirectCast(Me("WindowBackgroundColor"), Media.Color)
            End Get
            Set(value As Media.Color)
                Me("WindowBackgroundColor") = value
            End Set
        End Property

        ''' <summary>
        ''' The default text "Normal" is parsed into the WindowState enum when nothing has been
        ''' saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [WindowState] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("Normal")>
        Public Property WindowState() As Global.System.Windows.WindowState
            Get
                Return CType(Me("WindowState"), Global.System.Windows.WindowState)
            End Get
            Set(value As Global.System.Windows.WindowState)
                Me("WindowState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [FontSize] del formulario "), Global.System.Configuration.DefaultSettingValueAttribute("10")>
        Public Property WindowFontSize() As Double
            Get
                Return CDbl(Me("WindowFontSize"))
            End Get
            Set(value As Double)
                Me("WindowFontSize") = value
            End Set
        End Property

    End Class

End Namespace
