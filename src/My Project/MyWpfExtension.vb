Namespace My

    ''' <summary>
    ''' My.Application for WPF, as Visual Studio provides it: the running program's Application.
    ''' </summary>
    <HideModuleName>
    Module MyWpfExtension

        Friend ReadOnly Property Application As Application
            Get
                Return CType(System.Windows.Application.Current, Application)
            End Get
        End Property

    End Module

End Namespace
