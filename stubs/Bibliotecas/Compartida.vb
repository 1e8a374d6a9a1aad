' SUSTITUTO (stand-in) de la biblioteca externa Compartida, que no se puede obtener: solo los
' miembros que llama el formulario, escritos a partir de sus llamadas.
Namespace Compartida

    Public Class ForAll

        Public Enum AREAS
            NINGUNA = 0
        End Enum

        ''' <summary>0 es ningún proceso: el formulario lo envía como NULL.</summary>
        Public Enum PROCESO_CALENDARIO
            NINGUNO = 0
        End Enum

        Public Enum LOGAPLICACION
            ALTA = 1
        End Enum

        Public Enum LOGPROCESO
            KARDEX = 1
        End Enum

        ''' <summary>Numerado como TIPOEXAMENVAL del formulario.</summary>
        Public Enum TIPOEXAMEN
            ORDINARIO = 1
            EXTRA = 2
            TITULO = 3
            REGU = 4
            PASANTIA = 5
        End Enum

        ''' <summary>
        ''' Busca la materia en la lista del llamador; cada elemento es un arreglo {clave, nombre}.
        ''' Regresa "" cuando no la encuentra.
        ''' </summary>
        Public Function Busca_Nombre_Materia2(ByVal clave As String, ByVal lista As ArrayList) As String
            If lista Is Nothing Then Return ""
            For Each materia As String() In lista
                If materia(0).Trim = clave.Trim Then Return materia(1)
            Next
            Return ""
        End Function
    End Class

End Namespace
