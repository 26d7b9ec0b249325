''' <summary>
''' Pairs with Application.xaml, whose StartupUri opens MainWindow at launch.
''' </summary>
Public Class Application
    Inherits System.Windows.Application
End Class
