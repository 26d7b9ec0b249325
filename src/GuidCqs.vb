''' <summary>
''' Clase que nos vale para generar un GUID único
''' </summary>
Public Class GuidCqs : Implements IDisposable

    ''' <summary>
    ''' Me devuelve un objeto GUID
    ''' </summary>
    ''' <returns></returns>
    Public Shared ReadOnly Property Guid As Guid
        Get
            ' Each read calls System.Guid.NewGuid, so every access returns a different identifier
            ' and nothing is cached between reads.
            Return System.Guid.NewGuid
        End Get
    End Property

    ''' <summary>
    ''' Me da un texto (String) que contiene el GUID
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GuidToString As String
        Get
            ' Although this is an instance property, it only delegates to the shared Guid
            ' property, so each read yields a new identifier rendered by the default ToString as
            ' 32 hex digits in five hyphen-separated groups, 36 characters in all.
            Return GuidCqs.Guid.ToString
        End Get
    End Property

    ''' <summary>
    ''' Me devuelve un objeto GUID vacío
    ''' </summary>
    ''' <returns></returns>
    Public Shared ReadOnly Property Empty As Guid
        Get
            ' Returns System.Guid.Empty, which is the same value on every read, unlike Guid, which
            ' is new on every read.
            Return System.Guid.Empty
        End Get
    End Property

    ''' <summary>
    ''' Me da un texto (String) que contiene el GUID vacío
    ''' </summary>
    ''' <returns></returns>
    Public Shared ReadOnly Property EmptyToString As String
        Get
            ' Produces the same 36-character hyphenated text form as GuidToString, but always for
            ' the same empty value.
            Return System.Guid.Empty.ToString
        End Get
    End Property

#Region "Lo necesario para la creación de instancias"
    ''' <summary>
    ''' Elemento constructor QUE NO ES accesible a las clases que quieran instanciar nuestra clase
    ''' </summary>
    Protected Sub New()
        'Ahora, las instancias se crean a través de CreateNew
    End Sub

    ''' <summary>
    ''' Elemento que permite la creación de una instancia
    '''
    ''' Creado ya que no podemos/debemos acceder al instanciamiento directo con los NEW que proporciona VisualBasic
    ''' </summary>
    ''' <returns>Devuelve un valor de tipo GuidCqs (debidamente instanciado)</returns>
    Public Shared Function CreateNew() As GuidCqs
        ' New is Protected, so outside this class and its subclasses CreateNew is the only way to
        ' obtain an instance.
        Return New GuidCqs
    End Function
#End Region

#Region "Elementos necesarios para ACTUAR COMO DISPOSABLE"

    ''' <summary>
    ''' Campo para saber si ya hemos hecho el Dispose o no
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Propiedad de consulta para saber si ya se ha hecho el Dispose del objeto
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            ' Starts False and becomes True on the first Dispose call; no code shown here sets it
            ' back.
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Función que nos permite liberar los elementos que no son 
    ''' administrador automáticamente por el CGC (o sea: por mí)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">True, si he sido llamado directamente desde Dispose, False si he sido llamado desde el destructor</param>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag guard makes a second Dispose call a no-op, so calling Dispose twice is
        ' harmless.
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then

                'Liberar elementos administrados (a través del Dispose)
                'Realmente, ahora mismo no hay elementos que liberar

            End If

            'Aquí ya ha sido liberados los recursos, podemos marcar el valor
            Me.campoDisposedValue = True
        End If
    End Sub

    ''' <summary>
    ''' Función que permite liberar los elementos creador por el programador
    ''' y que NO estaban administrados por el Common Garbage Collector (GC)
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the shared cleanup with True (explicit call), then tells the garbage collector to
        ' skip finalization; this class declares no finalizer itself, so that call only matters
        ' for a subclass that adds one.
        Me.Dispose(paramQuienMeLLama:=True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
