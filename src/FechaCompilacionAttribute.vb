''' <summary>
''' Atributo para guardar la fecha de compilación del fichero
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute : Inherits Attribute

    ''' <summary>
    ''' Campo en el que guardo la fecha
    ''' </summary>
    Public Property FechaDeCompilacion As DateTime

    ''' <summary>
    ''' Elemento constructor, recibe la fecha de compilación
    ''' </summary>
    ''' <param name="paramFechaCompilacion">Fecha en la que se ha realizado el proceso de compilación</param>
    Public Sub New(ByVal paramFechaCompilacion As String)
        ' DateTime.Parse uses the current culture, so the text must match that culture's date
        ' format; malformed text throws FormatException when reflection builds the attribute.
        Me.FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)
    End Sub

End Class
