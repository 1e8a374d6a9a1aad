' SUSTITUTO (stand-in) de la biblioteca externa Valida_Datos_Calificaciones, que no se puede
' obtener: solo los miembros que llama el formulario, escritos a partir de sus llamadas.
Imports System.Globalization

Namespace Valida_Datos_Calificaciones

    Public Class Validar

        ''' <summary>
        ''' "N" para una calificación numérica, "L" para una literal permitida (SD y NP siempre, AC y
        ''' NA solo cuando se aceptan literales) y "X" para un texto que no es calificación.
        ''' </summary>
        Public Function Valida_Calificacion(ByVal calificacion As String, ByVal aceptaLiterales As Boolean) As Char
            Dim texto As String = If(calificacion, "").Trim.ToUpper
            Dim valor As Double
            If Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, valor) Then Return "N"c
            If texto = "SD" OrElse texto = "NP" Then Return "L"c
            If aceptaLiterales AndAlso (texto = "AC" OrElse texto = "NA") Then Return "L"c
            Return "X"c
        End Function
    End Class

End Namespace
