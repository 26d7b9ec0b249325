Option Explicit On
Option Strict On

Imports System.Windows.Input

Namespace Util.Command
''' <summary>
''' Comando que permite recibir Actions y Funct
''' </summary>
Public Class DelegateCommand : Implements ICommand, IDisposable

    ''' <summary>
    ''' Escribe el nombre de la clase que estamos utilizando
    ''' Muestra su valor OBLIGATORIAMENTE a través de GetCommand
    ''' </summary>
    Public Property ComandoNombre As String = String.Empty

    ''' <summary>
    ''' Me describe que es lo que genera el comando que gestiono
    ''' </summary>
    Public Property ComandoDescripcion As String = String.Empty

    ''' <summary>
    ''' Código de lo que necesita recibir/o da a través de la aplicación
    ''' Atención, es como una alarma. Genero el valor y me espero a que aplicación lo gestione
    ''' Yo solo genero el valor
    ''' </summary>
    Public Property KeyGesture As KeyGesture = Nothing

    ''' <summary>
    ''' Al utilizar los elementos de disparo ExecuteStart y ExecuterCompleted los disparo de diferente forma a como se disparaba anteriormente
    ''' Si el campo DispararEventosExecuterStartCompleted es TRUE
    ''' </summary>
    Public Property DispararEventosExecuterStartCompleted As Boolean = False



    ''' <summary>
    ''' Me sirve para publicar al resto de la APP, si el comando se está ejecutando o no.
    ''' 
    '''   - Lo debe de levantar el que lo ejecuta, nada más entrar a la función Execute
    '''   - Lo debe bajar el propio comando, cuando se haya guarro o limpio.
    ''' </summary>
    Public Property EstaEjecutandose As Boolean = False

    ''' <summary>
    ''' Propiedad que sirve para intercambiar texto con la interfaz de usuario
    ''' </summary>
    Public Property TextoParaInterfazUsuario As String = String.Empty


    ''' <summary>
    ''' Me devuelvo el comando en cuestión (el this)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property GetCommand As ICommand
        Get
            ' Returns this same instance typed as ICommand, so bindings can use GetCommand without
            ' a cast.
            Return Me
        End Get
    End Property

#Region "Elementos privados"

    ''' <summary>
    ''' Elemento constructor NO seguro (sin action, ni fun)
    ''' </summary>
    Protected Sub New()
        ' A subclass that uses this constructor must assign campoExecuteAction itself, because
        ' Execute invokes that delegate directly; InternetProcessStartUrlCommnad does this in its
        ' own constructor.
        Me.campoExecuteAction = Nothing
        Me.campoCanExecuteAction = Nothing
    End Sub

    ''' <summary>
    ''' Elemento de Función de CanAction
    ''' </summary>
    Protected campoCanExecuteAction As Predicate(Of Object)

    ''' <summary>
    ''' Valor de retorno de la anterior llamada
    ''' CanExecuteChange se dispara si este anterior se diferencia del nuevo.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Action que se realizará al entrar en Execute
    ''' </summary>
    Protected campoExecuteAction As Action(Of Object)

#End Region

#Region "Elementos Públicos"

    ''' <summary>
    ''' Convenience overload with no predicate: such a command reports CanExecute as True in every
    ''' case and never subscribes to requery notifications.
    ''' </summary>
    Public Sub New(ByVal paramAction As Action(Of Object))
        Me.New(paramAction:=paramAction, paramExecFunc:=Nothing)
    End Sub

    ''' <summary>
    ''' Main constructor: it resets the descriptive properties, rejects a Nothing action with
    ''' ArgumentNullException before storing anything, and keeps the predicate exactly as given,
    ''' where Nothing means always executable.
    ''' </summary>
    Public Sub New(ByVal paramAction As Action(Of Object), ByVal paramExecFunc As Predicate(Of Object))

        Me.ComandoNombre = String.Empty
        Me.ComandoDescripcion = String.Empty
        Me.KeyGesture = Nothing

        'Si tenemos un elemento que es NOTHING
        ArgumentNullException.ThrowIfNull(paramAction, NameOf(paramAction))

        'En el caso de execute, obligatoriamente ha de recibir una acción
        Me.campoExecuteAction = paramAction

        'Si la función es NOTHING, CanExecute devolverá siempre True
        Me.campoCanExecuteAction = paramExecFunc

    End Sub

    ''' <summary>
    ''' Evento disparado cuando un elemento o comando que recibe el comando da una orden de cambio
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            ' Handlers are forwarded to CommandManager.RequerySuggested, which WPF raises on focus
            ' and input changes so that bound controls ask CanExecute again; with no predicate the
            ' answer cannot change, so no handler is attached.
            If Not IsNothing(campoCanExecuteAction) Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler
        RemoveHandler(value As EventHandler)
            ' Uses the same predicate test as AddHandler, so removal is forwarded only while a
            ' predicate is set.
            If Not IsNothing(campoCanExecuteAction) Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
            'Obligatorio en un evento Custom, no hace nada
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Función que nos da acceso a controlar si realmente se puede generar la acción 
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Dim resultado As Boolean = False
        If campoCanExecuteAction Is Nothing Then
            resultado = True
        Else
            ' The predicate receives the same parameter that WPF passes, normally the control's
            ' CommandParameter.
            resultado = Me.campoCanExecuteAction.Invoke(parameter)
        End If

        '¿He de generar un disparo?
        If Not Equals(Me.campoCanExecuteAnterior, resultado) Then
            Me.campoCanExecuteAnterior = resultado
            Me.OnCanExecuteChanged()
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Función que ejecuta la función de ICommand
    ''' </summary>
    ''' <param name="parameter"></param>
    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute

        '1.- Vamos a estar ejecutando un comando
        Me.EstaEjecutandose = True

        ' The default path invokes the action with no events and no exception capture, so anything
        ' the action throws propagates to whoever called Execute, once EstaEjecutandose is lowered.
        If Not Me.DispararEventosExecuterStartCompleted Then
            'Para no estarmos añadiendo overhead a la ejecución del comando
            '
            'sin necesidad, solo ejecutará la acción si esta
            Try
                Me.campoExecuteAction.Invoke(parameter)
            Finally
                Me.EstaEjecutandose = False
            End Try
        Else
            'Creamos la variable que nos va a recoger la excepción si hubiera
            Dim unException As Exception = Nothing
            ' With the flag set, ExecuteStart fires before the action, and ExecuterCompleted fires
            ' from Finally on both success and failure; a caught exception is not rethrown, so
            ' listeners learn of it only through the event arguments.
            Try

                '2.- Disparamos el evento de que comenzamos A EJECUTARNOS
                Me.OnExecuteStart(parameter)

                '3.- Hacemos nuestra ejecución de comando
                Me.campoExecuteAction(parameter)

            Catch ex As Exception
                ' Unwraps one level only: if the caught exception wraps another, the inner one is
                ' reported; otherwise the exception itself is reported.
                If ex.InnerException Is Nothing Then
                    unException = ex
                Else
                    unException = ex.InnerException
                End If
            Finally
                '4.- Lanzamento el proceso de que vamos a finalizar.,. hemos ido a Finally, luego ya no lo haré más
                Me.OnExecuteCompleted(parameter, unException)

                '5.- Marcamos que hemos llegado a un punto y ya no vamos a ejecutar más el disparador

            End Try
        End If

        '6.- marcamos que NO estamos ejecutándonos
        Me.EstaEjecutandose = False
    End Sub

    ''' <summary>
    ''' Función que lanza el evento CanExecuteChanged de este comando (DelegateCommand)
    ''' </summary>
    Protected Friend Sub OnCanExecuteChanged()
        ' In a Custom event, RaiseEvent runs the event's own RaiseEvent block rather than calling
        ' subscribers directly; handlers added through AddHandler are held by
        ' CommandManager.RequerySuggested.
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub

#Region "Evento Start"
    ''' <summary>
    ''' Evento que nos vale para activar procesos indicando el inicio de la ejecución de DelegateCommand
    ''' </summary>
    Public Event ExecuteStart As EventHandler(Of DelegateCommandEjecutadoEventArgs)

    ''' <summary>
    ''' Función que lanza, la activación del evento ExecuteStart de este comando (DelegateCommand)
    ''' Protected internal para que NO PUEDA SER SOBREESPECIFICADO NI UTILIZADO DE FORMA EXTERNA
    ''' 
    ''' Atención. Si no hay receptor del evento, no lo dispara.
    ''' </summary>
    ''' <param name="parameter">Parámetro con el que se ha llamado al comando</param>
    Protected Friend Sub OnExecuteStart(ByVal parameter As Object)
        'Si no hay nadie que esté suscrito NO LO LANZO (y me ahorro CUERDA sin sentido
        RaiseEvent ExecuteStart(sender:=Me, e:=New DelegateCommandEjecutadoEventArgs(parameter:=parameter, ex:=Nothing))
    End Sub

#End Region

#Region "Evento Executer_Completed"
    ''' <summary>
    ''' Evento que nos vale para activar procesos indicando el final de la ejecución de DelegateCommand
    ''' </summary>
    Public Event ExecuterCompleted As EventHandler(Of DelegateCommandEjecutadoEventArgs)

    ''' <summary>
    ''' Función que lanza, la activación del evento ExecuterCompleted de este comando (DelegateCommand)
    ''' Protected internal para que NO PUEDA SER SOBREESPECIFICADO NI UTILIZADO DE FORMA EXTERNA
    ''' </summary>
    ''' <param name="parameter">Parámetro con el que se ha llamado al comando</param>
    ''' <param name="ex">Excepción que ha ocurrido al ejecutar (null si no ha habido)</param>
    Protected Friend Sub OnExecuteCompleted(ByVal parameter As Object, ByVal ex As Exception)
        ' On success ex is Nothing, which makes DelegateCommandEjecutadoEventArgs.IsValid report
        ' True for listeners.
        RaiseEvent ExecuterCompleted(sender:=Me, e:=New DelegateCommandEjecutadoEventArgs(parameter:=parameter, ex:=ex))
    End Sub
#End Region

#End Region

#Region "Nesecidades de Dispose"

    ''' <summary>
    ''' Campo para saber si ya hemos hecho el Dispose o no
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Propiedad de consulta para saber si ya se ha hecho el Dispose del objeto
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Función que nos permite liberar los elementos que no son 
    ''' administrador automáticamente por el CGC (o sea: por mí)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">True, si he sido llamado directamente desde Dispose, False si he sido llamado desde el destructor</param>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        If Not Me.campoDisposedValue Then
            ' Only the explicit path (True) marks the object disposed and clears its state; a call
            ' with False leaves everything untouched, so IsDisposed stays False.
            If paramQuienMeLLama Then

                '0.- Me marco como disposed para no re-disposearme
                Me.campoDisposedValue = True

                '1.- Liberar elementos administrados
                If Me.campoExecuteAction IsNot Nothing Then
                    ' Dropping the delegates releases the objects they capture so those can be
                    ' collected; after this the command has no action left to run, so Execute must
                    ' not be called.
                    Me.campoExecuteAction = Nothing
                End If

                If Me.campoCanExecuteAction IsNot Nothing Then
                    Me.campoCanExecuteAction = Nothing
                End If

                If Not IsNothing(Me.KeyGesture) Then
                    Me.KeyGesture = Nothing
                End If

                ' Name and description become Nothing rather than String.Empty, so code that reads
                ' them after Dispose has to handle Nothing.
                Me.ComandoNombre = Nothing
                Me.ComandoDescripcion = Nothing
                Me.DispararEventosExecuterStartCompleted = False
                Me.EstaEjecutandose = False

                Me.TextoParaInterfazUsuario = Nothing

            End If
        End If
    End Sub

    ''' <summary>
    ''' Función que permite liberar los elementos creador por el programador
    ''' y que NO estaban administrados por el Common Garbage Collector (GC)
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the cleanup with True and then suppresses finalization; repeated calls add nothing
        ' because the disposed flag is already set.
        Me.Dispose(paramQuienMeLLama:=True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
