Partial Public Class FInsertaKardexDirecto
    Inherits System.Windows.Forms.Form

#Region "DECLARACION"
#Region "PUBLIC"
    ''' <summary>
    ''' Per-type exam counts, in the order ordinary, extra, title, regularization; each is a Short.
    ''' </summary>
    Public Structure N_EXAMENES
        Public ordinarios, extras, titulos, regularizaciones As Short

        Public Sub New(ByVal ord As Short, ByVal ext As Short, ByVal tit As Short, ByVal reg As Short)
            Me.ordinarios = ord
            Me.extras = ext
            Me.titulos = tit
            Me.regularizaciones = reg
        End Sub
    End Structure

    ''' <summary>
    ''' SIN_CAL is 1 and CON_CAL is 0, so the numeric order is the reverse of the declaration order.
    ''' </summary>
    Public Enum TIPOFILTRO
        SIN_CAL = 1
        CON_CAL = 0
    End Enum

    Public Enum TREGISTRO_KARDEX
        DESCONOCIDO = 0
        CALIFICACION = 1 'SE DEJA ASENTADO UNA CALIFICACION DEL ALUMNO: # O CREDITOS
        REG_ADMINISTRATIVO = 2 'OBSERVACION, ZONA 0000, REVALIDACION: ### ASIGNATURAS CREDITADAS
    End Enum

    ' TIPO DE REGISTROS
    Enum MODALIDADES

        ''' <summary>
        ''' -1 sits outside both groups: 1 to 4 are accreditation kinds and 5 to 11 are revalidation
        ''' kinds.
        ''' </summary>
        NO_EXISTE = -1

        'TIPOS DE ACREDITACION 
        NO_ESPECIFICADO = 0
        TERCERA_VEZ = 1
        CONDICIONADA = 2
        ADELANTADA = 3
        NORMAL = 4
        'TIPOS DE CREDITACION
        REVALIDACION_NORMAL = 5
        REVALIDACION_TEMPORAL = 6
        REVALIDACION_NIVEL_CARRERA = 7
        REVALIDACION_NIVEL_JALVIVIO_LLEGADA = 8 'JALVIVIO como Destino de Revalidación (Llegada)
        REVALIDACION_NIVEL_UNIVERSIDAD_EXTERNA_LLEGADA = 9 'Universidad Externa como Destino de Revalidación (Llegada)
        REVALIDACION_NIVEL_JALVIVIO_SALIDA = 10 'JALVIVIO como Origen de Revalidación (Salidad)
        REVALIDACION_NIVEL_UNIVERSIDAD_EXTERNA_SALIDA = 11 'Universidad Externa como Origen de Revalidación (Salidad)
    End Enum
#End Region

    Public Enum TIPO_VALIDACION
        DESCONOCIDO = 0
        ALPHA_NUMERO = 1
        ENTEROS = 2
        LETRAS = 3
        ALPHA_NUMERO_LETRAS = 4
    End Enum

    ''' <summary>
    ''' TEXAMEN, EXAMENES and TIPOEXAMENVAL share the values 1 to 4 for the same exam kinds;
    ''' TIPOEXAMENVAL adds 5.
    ''' </summary>
    Public Enum TEXAMEN
        ORDINARIO = 1
        EXTRA = 2
        TITULO = 3
        REGU = 4
    End Enum

    Public Enum TEXAMEN_DIRECTOS
        NO_SE = 0
        X_ACREDITACION = 12
        X_DOCUMENTO = 13
    End Enum

    Enum EXAMENES
        ORD = 1 ' 1ER EXAMEN ORDINARIO
        EXTRA = 2 ' 1ER EXTRAORDINARIOS
        TIT = 3
        REG = 4 'REGULARIZACION
    End Enum

    ' The numbers are the clave_tipo_examen codes stored in the kardex, so they must not be
    ' renumbered.
    Public Enum TIPOEXAMENVAL
        ORDINARIO = 1
        EXTRA = 2
        TITULO = 3
        REGU = 4
        PASANTIA = 5
    End Enum

    Enum INSERTO
        ''' <summary>
        ''' Only the negative value is an error; 2 and 3 both mean an existing row was updated
        ''' rather than inserted.
        ''' </summary>
        ERRROR = -1
        NO = 0
        SI = 1
        ACTUALIZO_CALIF = 2
        ACTUALIZO_ALGO = 3
    End Enum


#End Region
End Class
