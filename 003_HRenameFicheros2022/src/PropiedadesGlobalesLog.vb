Imports Dll_Wpf_UC_Libreria_2020.Util.FileSystem
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

''' <summary>
''' Nombre....: PropiedadesGlobalesLog
''' Fecha.....: jueves, 10 de abril de 2014
''' Comentario: Clase que se encarga exponer las funcionalidades de las dos propiedades
'''             necesarias para el manejo del Log
'''             . DirectorioParaElLog -> Donde se crean los logs
'''             . SeEscribeElLog      -> Si se crea o no el LOg
'''             No se ha usar esta clase, si no que plantearse a futuro el obtenerlas de un XML
''' </summary>
Friend Class PropiedadesGlobalesLog
    ''' <summary>
    ''' Path a un directorio donde se escribrán los ficheros de Log
    ''' No se usa una cadena sencilla, se usa un objeto POCO con funcionalidad
    ''' </summary>
    Friend Shared DirectorioParaElLog As DirectoryDeTrabajo
    ''' <summary>
    ''' Parámetro que indica si el proceso debe o no sacar los datos por Log
    ''' <remarks>El valor por defecto es Si se escribe el LOG</remarks>
    ''' </summary>
    Friend Shared SeEscribeElLog As Boolean = True

    ''' <summary>
    ''' Se debe asegurar que se establecen las variables de forma conveniente
    ''' <b>Por defecto el valor es CORRECTO</b>
    ''' </summary>
    Shared Sub New()
        'Todos los procesos que use esta clase deben usar esta propieda
        'Cuando se necesitan establecer el path, las variables
        'se debe hacer a traves de estos métodos ZSet...

        'El defecto el valor siempre si que debe escribir el Log
        'no han decidido lo contrario
        SeEscribeElLog = True
    End Sub

    ''' <summary>
    ''' Stores a new DirectoryDeTrabajo built from the argument, not the argument itself. Later
    ''' changes made through the caller's reference do not reach DirectorioParaElLog.
    ''' </summary>
    Friend Shared Sub ZSetDirectorioParaElLog(paramDirectorioParaElLog As DirectoryDeTrabajo)
        ' Until this is called, DirectorioParaElLog is Nothing. SeEscribeElLog is the only field
        ' the shared constructor sets.
        DirectorioParaElLog = New DirectoryDeTrabajo(paramDirectorioParaElLog)
    End Sub

End Class
