Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports GenerarUnGUIDunico
Imports Xunit

Public Class FechaCompilacionAttributeTests

    ''' <summary>
    ''' Reads the build date attribute while the thread runs under the given culture, then restores
    ''' the previous culture in Finally so later tests on the same thread keep their original
    ''' culture even if the read throws.
    ''' </summary>
    Private Shared Function FechaBajo(ByVal cultura As String) As DateTime
        Dim anterior As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo(cultura)
            Return GetType(GuidCqs).Assembly.GetCustomAttribute(Of FechaCompilacionAttribute)().FechaDeCompilacion
        Finally
            Thread.CurrentThread.CurrentCulture = anterior
        End Try
    End Function

    <Fact>
    Public Sub ElEnsambladoLlevaLaFechaDeEsteBuildEnCualquierCultura()
        Dim enEspanol As DateTime = FechaBajo("es-ES")
        Dim enIngles As DateTime = FechaBajo("en-US")

        ' Equal results under Spanish and US cultures show that the stored date does not depend on
        ' the current culture.
        Assert.Equal(enEspanol, enIngles)
        ' This check requires the tests to run within an hour after the build.
        Assert.InRange(enEspanol, DateTime.Now.AddHours(-1), DateTime.Now)
    End Sub

End Class
