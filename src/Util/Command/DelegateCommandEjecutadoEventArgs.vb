Option Explicit On
Option Strict On

Namespace Util.Command
''' <summary>
''' Immutable payload shared by ExecuteStart and ExecuterCompleted: the parameter the command ran
''' with, plus the exception caught during execution, which is Nothing for ExecuteStart and on
''' success.
''' </summary>
Public Class DelegateCommandEjecutadoEventArgs : Inherits EventArgs

    ''' <summary>
    ''' Excepción por si, justo en esta ejecución, hubiera habido un problema
    ''' </summary>
    Private ReadOnly _ex As Exception = Nothing

    ''' <summary>
    ''' Argumento de llamadas de la ejecución. 
    ''' </summary>
    Private ReadOnly _parameter As Object = Nothing


    ''' <summary>
    ''' Typed as Object, so a listener must cast it to Exception to read its message or stack.
    ''' </summary>
    Public ReadOnly Property Exception As Object
        Get
            Return Me._ex
        End Get
    End Property

    Public ReadOnly Property Parameter As Object
        Get
            Return Me._parameter
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            ' True exactly when no exception was recorded.
            Return Me._ex Is Nothing
        End Get
    End Property

    Public Sub New(ByVal parameter As Object, ByVal ex As Exception)
        Me._ex = ex
        Me._parameter = parameter
    End Sub

End Class
End Namespace
