Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Lógica de interacción para MainWindow.xaml
''' </summary>
Partial Public Class MainWindow

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Generates a fresh identifier, shows it in the read-only box, and copies it at once; marking
    ''' the event Handled stops the Click from routing any further.
    ''' </summary>
    Private Sub ButtonGenerar_Click(sender As Object, e As RoutedEventArgs)
        Me.TextBoxResultado.Text = System.Guid.NewGuid().ToString
        AccionPortapapelesCopiar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The copy works on the current selection, so the whole text is selected, copied, and then the
    ''' caret is placed at the end with nothing selected; the beep confirms the copy.
    ''' </summary>
    Private Sub AccionPortapapelesCopiar()
        Me.TextBoxResultado.SelectAll()
        Me.TextBoxResultado.Copy()
        Me.TextBoxResultado.SelectionLength = 0
        Me.TextBoxResultado.SelectionStart = Me.TextBoxResultado.Text.Length
        System.Media.SystemSounds.Beep.Play()
    End Sub

    Private Sub ButtonCopiar_Click(sender As Object, e As RoutedEventArgs)
        AccionPortapapelesCopiar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Only the left button drags the borderless window, because DragMove requires the left button
    ''' to be down; the right button is handled separately and closes the window.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            Me.DragMove()
        End If
        e.Handled = True
    End Sub

    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Always allowed, so the Cerrar button bound to ApplicationCommands.Close stays enabled.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

End Class
