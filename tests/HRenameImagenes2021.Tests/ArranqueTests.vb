Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>The start job: the main window opens, and its settings survive a restart.</summary>
Public Class ArranqueTests

    <Fact>
    Public Sub MainWindowTres_GuardaAlCerrarYRestauraAlAbrir()
        ' Deleting the settings file first means the values checked in the second window can only
        ' come from what the first one saved on closing.
        Dim ini = New IniFile("H_RenameImagenes2021").RutaFichero
        File.Delete(ini)
        Sta.Run(Sub()
                    Dim ventana As New MainWindowTres()
                    ventana.Show()
                    ' The size is set while the window is normal and then it is maximized, so the
                    ' second window must restore both 700 by 480 and Maximized.
                    ventana.Width = 700
                    ventana.Height = 480
                    ventana.Topmost = True
                    ventana.WindowState = WindowState.Maximized
                    ventana.Close()
                End Sub)
        Assert.True(File.Exists(ini))
        Sta.Run(Sub()
                    Dim ventana As New MainWindowTres()
                    ' These are checked before Show, so the saved settings must already be applied
                    ' when the window is constructed.
                    Assert.Equal(700.0, ventana.Width)
                    Assert.Equal(480.0, ventana.Height)
                    Assert.True(ventana.Topmost)
                    Assert.True(ventana.MenuVentanaSiempreVisible.IsChecked)
                    Assert.Equal(WindowState.Maximized, ventana.WindowState)
                    ventana.Show()
                    ventana.Close()
                End Sub)
    End Sub

End Class
