Option Explicit On
Option Strict On

Imports System.IO
Imports System.Reflection
Imports System.Windows.Input

Namespace Util.Command
''' <summary>
''' Comando que lanza/recibe , una url y la lanza para que la gestione cada navegador de internet.
''' </summary>
Public Class InternetProcessStartUrlCommnad
    Inherits DelegateCommand
    Implements System.Windows.Input.ICommand

    ''' <summary>
    ''' Me indica la dirección-Url-String que se va a poner en marcha.
    ''' Es de solo lectura y la puede setear el propio comando, cuando ejecuta (cuando se ejecuta)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property DireccionUrlQueSeMuestra As String

    ''' <summary>
    ''' Elemento SET Protegido que nos permite modificar el contenido de DireccionUrlQueSeMuestra
    ''' </summary>
    ''' <param name="value"></param>
    Protected WriteOnly Property SetDireccionUrlQueSeMuestra As String
        Set(value As String)
            ' Writes the auto-property's backing field directly, the only way to change the
            ' ReadOnly DireccionUrlQueSeMuestra, and it is open only to this class and its
            ' subclasses.
            _DireccionUrlQueSeMuestra = value
        End Set
    End Property

    ''' <summary>
    ''' Constructor del comando
    ''' </summary>
    Public Sub New()
        ' Builds on the protected parameterless base constructor and points both base delegates at
        ' this class's own methods, so the base Execute and CanExecute run the URL logic; the
        ' lambda adapts the predicate's argument to the named parameter.
        Me.campoExecuteAction = AddressOf Me.ICommand_Execute
        Me.campoCanExecuteAction = Function(param As Object) Me.ICommand_CanExecute(paramParameter:=param)

        ' Reflection on the running constructor gives its declaring type, so the name is
        ' InternetProcessStartUrlCommnad.
        Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
        Me.ComandoDescripcion = "Pone en marcha la System.Uri recibida a través del parámetro, la idea es que sea una canción, o un video."
        ' False keeps the base Execute on its direct-invoke path, so ExecuteStart and
        ' ExecuterCompleted are not raised.
        Me.DispararEventosExecuterStartCompleted = False
    End Sub

    ''' <summary>
    ''' Because the class re-implements ICommand, calls made through the interface land here
    ''' directly. The parameter is valid only if its runtime type is exactly String, it is not
    ''' blank, and System.Uri accepts it; a relative text such as "docs/a.txt" makes the Uri
    ''' constructor throw, and the Catch turns that into False instead of an error.
    ''' </summary>
    Private Function ICommand_CanExecute(paramParameter As Object) As Boolean Implements ICommand.CanExecute
        Dim resultado As Boolean = False


        Try
            '1.- comprobamos o que parameter sea NULL
            If (paramParameter IsNot Nothing) AndAlso (paramParameter.GetType = GetType(String)) Then

                ' Cannot yield Nothing here, because the runtime type was checked to be String on
                ' the line above.
                Dim unaCadena As String = TryCast(paramParameter, String)

                If Not String.IsNullOrWhiteSpace(unaCadena) Then

                    '2.- Comprobamos que se pueda construir System.Uri
                    Dim unaUri As New System.Uri(unaCadena)

                    '3.- De haber pasado el anterior punto, no hay error.
                    resultado = True
                End If
            End If
        Catch ex As Exception
            '1.- no hay ninguna acción. pero sí decido que NO SEA VÁLIDO
            resultado = False
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Also reached directly through the re-implemented ICommand.Execute, so it validates the
    ''' parameter again before starting anything; each step is recorded in a StringWriter trace
    ''' formatted with the current culture.
    ''' </summary>
    Private Sub ICommand_Execute(ByVal parameter As Object) Implements ICommand.Execute
        '0.- Variables para poner en marcha
        Dim unaUrl As String = String.Empty

        Using unTextWriter As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)

            unTextWriter.WriteLine()
            unTextWriter.WriteLine("---")
            unTextWriter.WriteLine("Ensamblado [{0}]", MethodBase.GetCurrentMethod.Module.Name)
            unTextWriter.WriteLine("Clase .... [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
            unTextWriter.WriteLine("Función .. [{0}]", MethodBase.GetCurrentMethod.Name)
            unTextWriter.WriteLine("Realiza la tarea de lanzar una dirección URL, en el navegador")
            unTextWriter.WriteLine("---")

            Try
                '1.- Inicializamos variables de trabajo
                unaUrl = String.Empty

                unTextWriter.WriteLine("Proceso [Start] - Comprobación parámetro - Iniciando")
                ' An invalid parameter starts nothing; only the explanation of the requirements is
                ' written to the trace.
                If Me.ICommand_CanExecute(paramParameter:=parameter) Then
                    unTextWriter.WriteLine("Proceso [Start] - Comprobación parámetro - Finalizado OK")

                    '2.- Aquí ya, sí que podemos hacer la conversión, con una LOGICA
                    unTextWriter.WriteLine("Proceso [Start] - Conversion a cadena - Iniciando")
                    unaUrl = TryCast(parameter, String)
                    Me.SetDireccionUrlQueSeMuestra = unaUrl
                    unTextWriter.WriteLine("Proceso [Start] - Conversion a cadena - Finalizado OK")

                    '3.- Inicio del proceso
                    unTextWriter.WriteLine("Proceso [Start] - Iniciando")

                    'Ejecución todo en Double using
                    'using => para que libere loe elementos.
                    'using => Para que le dé la visibilidad de utilización de Variables.
                    Using unProcess As New Process()
                        With unProcess
                            unTextWriter.WriteLine("Proceso [Start] - Cargando propiedades")
                            ' UseShellExecute True lets the Windows shell open the text with its
                            ' registered handler, which for a web address is the default browser;
                            ' a URL is not an executable, so starting it without the shell would
                            ' fail.
                            .StartInfo.FileName = unaUrl
                            unTextWriter.WriteLine("Proceso [Start] - [.StartInfo.FileName = {0}] ", unaUrl)

                            .StartInfo.UseShellExecute = True
                            unTextWriter.WriteLine("Proceso [Start] - [.StartInfo.UseShellExecute = True] ")

                            .StartInfo.CreateNoWindow = True
                            unTextWriter.WriteLine("Proceso [Start] - [.StartInfo.CreateNoWindow = True] ")

                            'Ponemos en marcha el proceso
                            .Start()
                            unTextWriter.WriteLine("Proceso [Start] - Ejecutado")
                        End With
                    End Using

                    'Mensaje de OK
                    unTextWriter.WriteLine("Proceso [Start] - Finalizado OK")
                    unTextWriter.WriteLine("---")
                Else
                    unTextWriter.WriteLine("---")
                    unTextWriter.WriteLine("El objeto [parámetro] recibido no cumple las condiciones necesarias")
                    unTextWriter.WriteLine(" - Debe ser una cadena de texto (OBLIGATORIAMENTE)")
                    unTextWriter.WriteLine(" - No puede ser NULL")
                    unTextWriter.WriteLine(" - Tiene que contener un objeto String")
                    unTextWriter.WriteLine(" - El String no puede ser Null, empty o WhiteSpace")
                    unTextWriter.WriteLine(" - Tiene que poder convertirse en una URL Valida")
                    unTextWriter.WriteLine()

                    unTextWriter.WriteLine("Proceso [Start] - Finalizado Problema con parámetro")
                    unTextWriter.WriteLine("Proceso [Start] - No se ejecuta")
                    unTextWriter.WriteLine("---")
                End If

            Catch ex As Exception
                ' Any failure from Process.Start, such as a scheme with no registered handler, is
                ' caught and written to the trace, which Finally hands to the Trace listeners, so
                ' this method never throws to its caller.
                unTextWriter.WriteLine("---")
                unTextWriter.WriteLine("Proceso [Start] - ERROR")
                unTextWriter.WriteLine("Proceso [Start] - No se ejecuta por un error")
                unTextWriter.WriteLine(ex.Message)
                unTextWriter.WriteLine("---")
            Finally
                ' The end marker is written on every path, whether the start succeeded, the
                ' parameter was rejected or an error occurred.
                unTextWriter.WriteLine("/Eof")
                Trace.WriteLine(unTextWriter.ToString())
            End Try

        End Using
    End Sub

#Region "Aplicación del Dispose"
    ''' <summary>
    ''' The IsDisposed check stops the cleanup from running twice; the URL is cleared first, and
    ''' then the base class clears the delegates and sets the disposed flag.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then

                Me._DireccionUrlQueSeMuestra = Nothing

                MyBase.Dispose(paramQuienMeLLama:=paramQuienMeLLama)

            End If
        End If
    End Sub
#End Region

End Class
End Namespace
