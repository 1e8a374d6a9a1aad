' SUSTITUTO (stand-in) de la biblioteca externa ComunesCalif, que no se puede obtener: solo los
' miembros que llama el formulario, escritos a partir de sus llamadas.
Imports System.Globalization

Namespace ComunesCalif

    Public Class Comunes

        Public Enum TIPOSEXAMEN_MEDICINA
            ORDINARIO = 1
            EXTRAORDINARIO = 2
            TITULO = 3
            REGULARIZACION = 4
            PASANTIA = 5
            ACREDITACION = 12
            DOCUMENTO = 13
        End Enum

        ''' <summary>True cuando el texto es una calificación numérica de 0 a 10.</summary>
        Public Function EsValida_Formatear(ByVal calificacion As String) As Boolean
            Dim valor As Double
            Return Double.TryParse(calificacion, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, valor) AndAlso valor <= 10
        End Function

        ''' <summary>
        ''' La calificación numérica en su forma guardada, con un decimal ("8" da "8.0"), o "-1"
        ''' cuando no es una calificación válida.
        ''' </summary>
        Public Function Formatear_Calificacion_WEB(ByVal calificacion As String, ByVal facultad As String, ByVal tipo_examen As TIPOSEXAMEN_MEDICINA, ByVal redondear As Boolean, ByVal web As Boolean) As String
            If Not EsValida_Formatear(calificacion) Then Return "-1"
            Return Double.Parse(calificacion, CultureInfo.InvariantCulture).ToString("0.0", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
