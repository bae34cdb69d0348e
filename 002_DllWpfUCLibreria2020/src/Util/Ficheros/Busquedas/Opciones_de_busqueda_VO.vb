Imports System.Reflection
Imports System.Globalization
Imports System.IO


Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' Clase empleada para pasar valores, actuando como un VO.<para/>
    ''' Se incluirán propiedades:<para/>
    '''   - Solo para escribirlas.<para/>
    '''   - Solo para leerlas.<para/>
    '''   - Propiedades de lectura y escritura.<para/>
    ''' Estará basado y pensado para ser utilizaco desde el control:<para/>
    '''   UC_OpcionesDeBusquedaFicheros.xaml<para/>
    ''' </summary>
    Public Class OpcionesDeBusquedaVO
        Implements IDisposable

#Region "1. Variables (campos internos), tanto públicos como privados de esta clase:"

        ''' <summary>
        ''' (Propiedad de esta clase)
        ''' ¿Permitimos realizar la búsqueda de ficheros de forma recursiva en los directorios que se encuentren.
        ''' ¿Permitir arrastre recursivo en subdirectorios?
        ''' </summary>
        Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase)
        ''' ¿Permitimos realizar búsquedas desde directorios raíz de las unidades del equipo?
        ''' ¿Permitir arrastre desde directorios raiz de unidades?
        ''' </summary>
        Public Property PermitirDirectoriosRaizDeUnidades As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar directorios Vacíos?
        ''' </summary>
        Public Property PermitirDirectoriosVacios As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar directorios ReadOnly?
        ''' </summary>
        Public Property PermitirDirectoriosReadOnly As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar directorios Ocultos?
        ''' </summary>
        Public Property PermitirDirectoriosOcultos As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar directorios que no existan en disco ?
        ''' </summary>
        Public Property PermitirDirectoriosQueNoExistenEnDisco As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar ficheros de longitud Cero ?
        ''' </summary>
        Public Property PermitirFicherosVacios As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar ficheros ReadOnly?
        ''' </summary>
        Public Property PermitirFicherosReadOnly As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar ficheros Ocultos?
        ''' </summary>
        Public Property PermitirFicherosOcultos As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) ¿Permitir arrastrar ficheros que no existen en disco ?
        ''' </summary>
        Public Property PermitirFicherosQueNoExistenEnDisco As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) Tamaño mínimo del fichero para poder ser tenido en cuenta.
        ''' </summary>
        Public Property TamañoMinimo As Long

        ''' <summary>
        ''' (Propiedad de esta clase) Tamaño máximo del fichero para poder ser tenido en cuenta.
        ''' </summary>
        Public Property TamañoMaximo As Long

#End Region
#Region "2. Constructor(es) de esta clase:"

        ''' <summary>
        ''' (Constructor de esta clase)
        ''' Representan las posibles opciones existentes, por defecto, y que pueden ser modificadas por el usuario mediante un formulario.
        ''' </summary>
        Public Sub New()
            ' Every instance built without an argument starts from the Reset defaults. Recursion,
            ' drive roots, empty entries and read-only entries are allowed, hidden and missing
            ' ones are refused, and both sizes are 0.
            Me.Reset()
        End Sub

        Public Shared Function CreateNew() As OpcionesDeBusquedaVO
            Dim miObjetoVentanaOpcionesDeBusquedaVO As New OpcionesDeBusquedaVO()
            Return miObjetoVentanaOpcionesDeBusquedaVO
        End Function

        ''' <summary>
        ''' (Constructor de esta clase)
        ''' Hace de constructor copia, siendo muy útil, en estos momentos, para devolver clones con ToVO.
        ''' </summary>
        ''' <param name="paramObjetoVentanaOpcionesDeBusquedaVO"></param>
        Public Sub New(ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO)
            ' A Nothing argument leaves every property at its type default, all False and both
            ' sizes 0, because Reset is not run on this path. Create(Nothing), in contrast,
            ' returns the Reset defaults.
            Me.FromClone(paramObjetoVentanaOpcionesDeBusquedaVO)
        End Sub

        ''' <summary>
        ''' Nothing yields the Reset defaults. Any other argument yields an independent copy through
        ''' the copy constructor.
        ''' </summary>
        Public Shared Function Create(paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO) As OpcionesDeBusquedaVO
            If paramObjetoVentanaOpcionesDeBusquedaVO Is Nothing Then
                Return CreateNew()
            Else
                Return New OpcionesDeBusquedaVO(paramObjetoVentanaOpcionesDeBusquedaVO)
            End If
        End Function
#End Region
#Region "5. Metodos que pueden ser llamados, públicos de esta clase:"

        ''' <summary>
        ''' (Función de esta clase)
        ''' Devuelve un nuevo objeto de esta clase con TODAS sus propiedades copiadas, que
        ''' hacemos llamando a ToClone().
        ''' </summary>
        ''' <returns></returns>
        Public Function ToVO() As OpcionesDeBusquedaVO
            ' The copy is a new object, so later changes to either the copy or this object do not
            ' reach the other.
            Return Me.ToClone()
        End Function

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Copiamos TODAS las propiedades de la clase de entrada, ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO a
        ''' este objeto de esta clase usando: FromClone()
        ''' </summary>
        ''' <param name="paramObjetoVentanaOpcionesDeBusquedaVO"></param>
        Public Sub FromVO(paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO)
            Me.FromClone(paramObjetoVentanaOpcionesDeBusquedaVO)
        End Sub

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Copiamos TODAS las propiedades de la clase de entrada, ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO a
        ''' este objeto de esta clase.
        ''' </summary>
        ''' <param name="paramObjetoVentanaOpcionesDeBusquedaVO"></param>
        Public Sub FromClone(paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO)
            ' On Nothing the current values are kept. When called from the copy constructor, that
            ' means the type defaults.
            If paramObjetoVentanaOpcionesDeBusquedaVO Is Nothing Then
                Exit Sub
            End If

            ' Any property added to this class has to be copied here and in ToClone. It also has
            ' to be set in Reset, EstablecerValoresComoFalse and Dispose, and read in IsEmpty and
            ' ToInforme, or copies and reports will leave it out.
            Me.PermitirBusquedasRecursivasEnSubdirectorios = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirBusquedasRecursivasEnSubdirectorios
            Me.PermitirDirectoriosRaizDeUnidades = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosRaizDeUnidades
            Me.PermitirDirectoriosVacios = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosVacios
            Me.PermitirDirectoriosReadOnly = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosReadOnly
            Me.PermitirDirectoriosOcultos = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosOcultos
            Me.PermitirDirectoriosQueNoExistenEnDisco = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosQueNoExistenEnDisco
            Me.PermitirFicherosVacios = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosVacios
            Me.PermitirFicherosReadOnly = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosReadOnly
            Me.PermitirFicherosOcultos = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosOcultos
            Me.PermitirFicherosQueNoExistenEnDisco = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosQueNoExistenEnDisco
            Me.TamañoMinimo = paramObjetoVentanaOpcionesDeBusquedaVO.TamañoMinimo
            Me.TamañoMaximo = paramObjetoVentanaOpcionesDeBusquedaVO.TamañoMaximo
        End Sub

        ''' <summary>
        ''' (Función de esta clase)
        ''' Devuelve un clon de las propiedades de esta clase en un objeto completamente nuevo.
        ''' </summary>
        ''' <returns></returns>
        Public Function ToClone() As OpcionesDeBusquedaVO
            ' The new instance runs Reset in its constructor, but every property is overwritten
            ' below, so the clone depends only on this object. Its campoDisposedValue starts False
            ' even when this object is disposed.
            Dim miVentanaOpcionesDeBusquedaVO_Clon As New OpcionesDeBusquedaVO()

            miVentanaOpcionesDeBusquedaVO_Clon.PermitirBusquedasRecursivasEnSubdirectorios = Me.PermitirBusquedasRecursivasEnSubdirectorios
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirDirectoriosRaizDeUnidades = Me.PermitirDirectoriosRaizDeUnidades
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirDirectoriosVacios = Me.PermitirDirectoriosVacios
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirDirectoriosReadOnly = Me.PermitirDirectoriosReadOnly
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirDirectoriosOcultos = Me.PermitirDirectoriosOcultos
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirDirectoriosQueNoExistenEnDisco = Me.PermitirDirectoriosQueNoExistenEnDisco
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirFicherosVacios = Me.PermitirFicherosVacios
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirFicherosReadOnly = Me.PermitirFicherosReadOnly
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirFicherosOcultos = Me.PermitirFicherosOcultos
            miVentanaOpcionesDeBusquedaVO_Clon.PermitirFicherosQueNoExistenEnDisco = Me.PermitirFicherosQueNoExistenEnDisco
            miVentanaOpcionesDeBusquedaVO_Clon.TamañoMinimo = Me.TamañoMinimo
            miVentanaOpcionesDeBusquedaVO_Clon.TamañoMaximo = Me.TamañoMaximo
            Return miVentanaOpcionesDeBusquedaVO_Clon
        End Function

        ''' <summary>
        ''' Overloads makes the protected Object.MemberwiseClone callable from outside. Every field
        ''' is a value type, so the shallow copy is complete. Unlike ToClone, it also copies
        ''' campoDisposedValue, so a copy of a disposed object reports IsDisposed True.
        ''' </summary>
        Public Overloads Function MemberwiseClone() As Object
            Return MyBase.MemberwiseClone()
        End Function

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Establece este objeto con los valores "DEFECTO"
        ''' </summary>
        Public Sub Reset()
            PermitirBusquedasRecursivasEnSubdirectorios = True
            PermitirDirectoriosRaizDeUnidades = True
            PermitirDirectoriosVacios = True
            PermitirDirectoriosReadOnly = True
            PermitirDirectoriosOcultos = False
            PermitirDirectoriosQueNoExistenEnDisco = False
            PermitirFicherosVacios = True
            PermitirFicherosReadOnly = True
            PermitirFicherosOcultos = False
            PermitirFicherosQueNoExistenEnDisco = False
            ' The setters store any Long as given, negatives included. No member of this class
            ' compares the minimum with the maximum.
            TamañoMinimo = 0
            TamañoMaximo = 0
        End Sub

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Establece todas las opciones de este objeto a False y los tamaños a 0.
        ''' </summary>
        Public Sub EstablecerValoresComoFalse()
            PermitirBusquedasRecursivasEnSubdirectorios = False
            PermitirDirectoriosRaizDeUnidades = False
            PermitirDirectoriosVacios = False
            PermitirDirectoriosReadOnly = False
            PermitirDirectoriosOcultos = False
            PermitirDirectoriosQueNoExistenEnDisco = False
            PermitirFicherosVacios = False
            PermitirFicherosReadOnly = False
            PermitirFicherosOcultos = False
            PermitirFicherosQueNoExistenEnDisco = False
            TamañoMinimo = 0
            TamañoMaximo = 0
        End Sub

        ''' <summary>
        ''' (Función de esta clase)
        ''' Devuelve un objeto nuevo de esta clase (Opciones_de_busqueda_VO) con los valores por defecto.<para/>
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function Empty() As OpcionesDeBusquedaVO
            ' This returns the Reset defaults, where several flags are True, so IsEmpty() on the
            ' result is False. The state that makes IsEmpty() return True is the one left by
            ' EstablecerValoresComoFalse or by Dispose.
            Return CreateNew()
        End Function

        ''' <summary>
        ''' (Función de esta clase)
        ''' Nos informará SI este objeto de esta clase (Opciones_de_busqueda_VO) está completamente vacío.<para/>
        ''' </summary>
        ''' <returns></returns>
        Public Function IsEmpty() As Boolean
            ' True only when every flag is False and both sizes are 0. An object holding the Reset
            ' defaults never counts as empty.
            If Me.PermitirBusquedasRecursivasEnSubdirectorios = False AndAlso
 Me.PermitirDirectoriosRaizDeUnidades = False AndAlso
 Me.PermitirDirectoriosVacios = False AndAlso
 Me.PermitirDirectoriosReadOnly = False AndAlso
 Me.PermitirDirectoriosOcultos = False AndAlso
 Me.PermitirDirectoriosQueNoExistenEnDisco = False AndAlso
 Me.PermitirFicherosVacios = False AndAlso
 Me.PermitirFicherosReadOnly = False AndAlso
 Me.PermitirFicherosOcultos = False AndAlso
 Me.PermitirFicherosQueNoExistenEnDisco = False AndAlso
 Me.TamañoMinimo = 0 AndAlso
 Me.TamañoMaximo = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Realizamos un volcado de este objeto, mostrando SOLO el valor de las propiedades de ESTA clase.
        ''' </summary>
        Friend Function ToInforme() As String
            Dim miInforme As String

            ' The writer uses the current culture, which governs how the date and sizes are
            ' formatted. The text is read before the Using block disposes the writer.
            Using miStringWriter = New StringWriter(CultureInfo.CurrentCulture)

                miStringWriter.WriteLine("----")
                ' DeclaringType is the class that declares ToInforme, so an instance of a derived
                ' class is still reported as OpcionesDeBusquedaVO.
                miStringWriter.WriteLine("{0,-50}: [{1}]", " Clase", MethodBase.GetCurrentMethod().DeclaringType.Name)

                ' Pattern "F" is the full date and long time of the current culture, so two
                ' reports of the same object differ in this line and change layout between
                ' cultures.
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Fecha local ", Date.Now.ToString("F"))
                ' {0,-50} left-aligns each label in a 50-character column so the colons line up,
                ' and Booleans print as True or False. For example, the recursion line with
                ' defaults ends in ": [True]".
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", Me.PermitirDirectoriosRaizDeUnidades)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", Me.PermitirDirectoriosReadOnly)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", Me.PermitirDirectoriosOcultos)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", Me.PermitirDirectoriosVacios)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", Me.PermitirDirectoriosQueNoExistenEnDisco)
                miStringWriter.WriteLine("----")

                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir ficheros Vacíos                    ", Me.PermitirFicherosVacios)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir ficheros ReadOnly                  ", Me.PermitirFicherosReadOnly)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir ficheros Ocultos                   ", Me.PermitirFicherosOcultos)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Permitir ficheros Que No Existen En Disco   ", Me.PermitirFicherosQueNoExistenEnDisco)
                miStringWriter.WriteLine("----")

                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Tamaño mínimo de búsqueda                   ", Me.TamañoMinimo)
                miStringWriter.WriteLine("{0,-50}: [{1}]", " - Tamaño máximo de búsqueda                   ", Me.TamañoMaximo)

                miStringWriter.WriteLine(" /Eof")

                miStringWriter.Flush()
                miInforme = miStringWriter.ToString()
            End Using

            Return miInforme
        End Function

#End Region
#Region "6. Metodos que podemos sobreescribir, normalmente privados o protected a esta clase pero que vienen de 'Implements':"

        ''' <summary>
        ''' (Campo de esta clase)
        ''' Information about whether this object has been disposed.
        ''' If true, it is an error to try to access properties or invoke methods other
        ''' than Dispose.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) (Solo lectura)<para/>
        ''' Nos informará si ya ha sido llamado el destructor, si ya ha sido liberado su espacio en memoria.<para/>
        ''' Esta propiedad nace/deriva del Interfaz IDisposable que forzamos, si no, nunca tendría lugar.<para/>
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' (Procedimiento sobreescrito de esta clase)
        ''' Implementamos el método Dispose, el cual nos permitirá liberar recursos en este objeto.<para/>
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Parámetro de tipo Boolean que nos informa de si ha sido llamado por Nosotr@s ('True') o por ".NET" nativo ('False').</param>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                ' The flag is set before the properties are cleared, so a second call does
                ' nothing.
                campoDisposedValue = True

                If paramQuienMeLLama Then
                End If

                ' Liberar campos de gran tamaño = NULL

                PermitirBusquedasRecursivasEnSubdirectorios = False
                ' With the line above, this leaves every option False and both sizes 0, so
                ' IsEmpty() returns True after Dispose.
                PermitirDirectoriosRaizDeUnidades = False
                PermitirDirectoriosVacios = False
                PermitirDirectoriosReadOnly = False
                PermitirDirectoriosOcultos = False
                PermitirDirectoriosQueNoExistenEnDisco = False
                PermitirFicherosVacios = False
                PermitirFicherosReadOnly = False
                PermitirFicherosOcultos = False
                PermitirFicherosQueNoExistenEnDisco = False
                TamañoMaximo = 0
                TamañoMinimo = 0

            End If
        End Sub

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Se implementa este código de SubClass "Dispose" para liberar la memoria ocupada por do esta clase.<para/>
        ''' Se añade este código para implementar IDisposable.<para/>
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Clase empleada para pasar valores, actuando como un VO.<para/>
    ''' Se incluirán propiedades:<para/>
    '''   - Solo para escribirlas.<para/>
    '''   - Solo para leerlas.<para/>
    '''   - Propiedades de lectura y escritura.<para/>
    ''' Estará basado y pensado para ser utilizaco desde el control:<para/>
    '''   UC_OpcionesDeBusquedaFicheros.xaml<para/>
    ''' </summary>
    Public Class ResultadoValidacionPersonalizada
        Implements IDisposable

#Region "1. Variables (campos internos), tanto públicos como privados de esta clase:"

        ''' <summary>
        ''' Both constructors assign this, so the False type default is never what a new object
        ''' shows. The default constructor makes it True.
        ''' </summary>
        Public Property IsValid As Boolean

        ''' <summary>
        ''' Operaciones inválidas (a indicar por programador) que se dan cuando arrastramos sobre el control<para/>
        ''' Será un tipo de dato enumerado.
        ''' </summary>
        Public Property TipoProblema As TipoProblemaValidacionE = TipoProblemaValidacionE.None

        ''' <summary>
        ''' Descripción más extensa sobre cada uno de los posibles operaciones inválidas (a indicar por programador)
        ''' que se dan cuando arrastramos sobre el control<para/>
        ''' </summary>
        Public Property DescripcionProblema As String = String.Empty

#End Region

#Region "2. Constructor(es) de esta clase:"

        ''' <summary>
        ''' (Constructor de esta clase)
        ''' Constructor por defecto, donde si no se le pasan valores, inicializará los miembros de esta clase.<para/>
        ''' </summary>
        Public Sub New()
            ' This matches Reset, so a new object counts as empty.
            Me.IsValid = True
            Me.TipoProblema = TipoProblemaValidacionE.None
            Me.DescripcionProblema = String.Empty
        End Sub

        ''' <summary>
        ''' (Función de esta clase)
        ''' Devuelve un objeto de esta clase, inclusive vacío.
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As ResultadoValidacionPersonalizada
            Dim miResultadoValidacionPersonalizada As New ResultadoValidacionPersonalizada
            Return miResultadoValidacionPersonalizada
        End Function

        ''' <summary>
        ''' (Constructor de esta clase)
        ''' Inicializa el objeto con los valores pasados como parámetros.
        ''' </summary>
        ''' <param name="paramIsValid"></param>
        ''' <param name="paramTipoProblema"></param>
        ''' <param name="paramDescripcionProblema"></param>
        Public Sub New(ByVal paramIsValid As Boolean, ByVal paramTipoProblema As TipoProblemaValidacionE, ByVal paramDescripcionProblema As String)
            Me.IsValid = paramIsValid
            Me.TipoProblema = paramTipoProblema
            ' The description is stored as given, Nothing included. IsEmpty and ToString both
            ' accept Nothing here.
            Me.DescripcionProblema = paramDescripcionProblema
        End Sub

#End Region

#Region "5. Metodos que pueden ser llamados, públicos de esta clase:"

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Dejamos los valores de defecto, luego, vacíos.
        ''' </summary>
        Public Sub Reset()
            ' After this call IsEmpty() returns True, whatever the previous values were.
            Me.IsValid = True
            Me.TipoProblema = TipoProblemaValidacionE.None
            Me.DescripcionProblema = String.Empty
        End Sub

        ''' <summary>
        ''' (Función de esta clase)
        ''' Devuelve un objeto de esta clase (Resultado_Validacion_Personalizada) completamente vacío.<para/>
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function Empty() As ResultadoValidacionPersonalizada
            ' Unlike OpcionesDeBusquedaVO.Empty, the object returned here does satisfy IsEmpty().
            Return CreateNew()
        End Function

        ''' <summary>
        ''' (Función de esta clase)
        ''' Nos informará SI este objeto de esta clase (Resultado_Validacion_Personalizada) está completamente vacío.<para/>
        ''' </summary>
        ''' <returns></returns>
        Public Function IsEmpty() As Boolean
            ' Empty means valid, no problem type, and a description that is Nothing, empty or only
            ' whitespace. A result marked invalid never counts as empty, even with no problem
            ' type.
            If Me.IsValid = True AndAlso
               Me.TipoProblema = TipoProblemaValidacionE.None AndAlso
               String.IsNullOrWhiteSpace(Me.DescripcionProblema) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' (Funcion de esta clase)
        ''' Devolvemos un String con los datos del Objeto.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String
            Dim miStringAcumulador As String

            ' {0,5} right-aligns the Boolean in five characters, so "True" gains a leading space
            ' and lines with True and False align. {1,25} right-aligns the enum name, so None is
            ' preceded by 21 spaces. A Nothing description prints as nothing.
            miStringAcumulador = String.Format("IsValid [{0,5}] * {1,25} * {2} ", Me.IsValid, Me.TipoProblema, Me.DescripcionProblema)

            Return miStringAcumulador
        End Function

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Realizamos un volcado de este objeto, mostrando SOLO el valor de las propiedades de ESTA clase.
        ''' </summary>
        Friend Function ToInforme() As String
            Dim miInforme As String

            Using miStringWriter = New StringWriter(CultureInfo.CurrentCulture)

                miStringWriter.WriteLine("----")
                ' As in the other report, DeclaringType names ResultadoValidacionPersonalizada
                ' even for an instance of a derived class.
                miStringWriter.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                miStringWriter.WriteLine("Datos de esta clase")
                miStringWriter.WriteLine("------------------------------------")
                miStringWriter.WriteLine("{0,-25}: [{1}]", " - IsValid             ", Me.IsValid)
                miStringWriter.WriteLine("{0,-25}: [{1}]", " - TipoProblema     ", Me.TipoProblema)
                miStringWriter.WriteLine("{0,-25}: [{1}]", " - DescripcionProblema    ", Me.DescripcionProblema)

                miStringWriter.Flush()
                miInforme = miStringWriter.ToString()
            End Using

            Return miInforme
        End Function

#End Region

#Region "6. Metodos que podemos sobreescribir, normalmente privados o protected a esta clase pero que vienen de 'Implements':"

        ''' <summary>
        ''' (Campo de esta clase)
        ''' Information about whether this object has been disposed.
        ''' If true, it is an error to try to access properties or invoke methods other
        ''' than Dispose.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' (Propiedad de esta clase) (Solo lectura)<para/>
        ''' Nos informará si ya ha sido llamado el destructor, si ya ha sido liberado su espacio en memoria.<para/>
        ''' Esta propiedad nace/deriva del Interfaz IDisposable que forzamos, si no, nunca tendría lugar.<para/>
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' (Procedimiento sobreescrito de esta clase)
        ''' Método de liberación de recursos; solo actúa la primera vez que se llama.<para/>
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Si fue llamado por nosotr@s o por .NET Native</param>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                ' Set before the properties are cleared, so only the first call changes them.
                campoDisposedValue = True

                If paramQuienMeLLama Then
                End If

                ' Liberar campos de gran tamaño = NULL

                Me.IsValid = False
                ' After Dispose, IsValid is False and the description is Nothing, so IsEmpty()
                ' returns False and ToString shows "IsValid [False]".
                Me.TipoProblema = TipoProblemaValidacionE.None
                Me.DescripcionProblema = Nothing

            End If
        End Sub

        ''' <summary>
        ''' (Procedimiento de esta clase)
        ''' Se implementa este código de SubClass "Dispose" para liberar la memoria ocupada por do esta clase.<para/>
        ''' Se añade este código para implementar IDisposable.<para/>
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
