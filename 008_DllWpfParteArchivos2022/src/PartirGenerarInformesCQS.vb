''' --------------------------------------------------------------------------------------------------
''' <summary>
''' Esta clase se usa para escribir secuencias de instrucciones y para generar informes
''' </summary>
''' <remarks></remarks>
Friend Class PartirGenerarInformesCQS
    Implements IDisposable

#Region "Declaraciones de constantes y variables"
    ''' <summary>
    ''' Suffijo, en el nombre del fichero, para un bat de recuperar el fichero
    ''' </summary>
    ''' <remarks></remarks>
    Private Const BAT01 As String = "Recuparacion01"
    ''' <summary>
    ''' Suffix for the second recovery script's file name, which joins the parts one by one. It must
    ''' match the name rebuilt for the readme in SaveRecuperarLeeme.
    ''' </summary>
    Private Const BAT02 As String = "Recuparacion02"
    ''' <summary>
    ''' Suffix for the readme's file name. Like the two script suffixes, it goes to
    ''' GenerarNombreFicheroParaInformes together with the parts directory and the original file.
    ''' </summary>
    Private Const BAT_LEEME As String = "Recuparacion_Leeme"

    ''' <summary>
    ''' Split data shared by every save step: the original file, the parts directory, the ordered
    ''' part list, the sizes and the MD5 value. ExecuteTrabajo passes it to each Save method.
    ''' Dispose releases it and sets it to Nothing, so ExecuteTrabajo must run before Dispose.
    ''' </summary>
    Private ObjContenidoPartirArchivos As PartirArchivosCQS

    ''' <summary>
    ''' Set to True on the first Dispose call and never reset. IsDisposed reports it, and it keeps a
    ''' second Dispose from releasing the split object again.
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' El valor de las comillas dobles
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly COMILLAS_DOBLES As Char = Convert.ToChar(34)

#End Region ' "Declaraciones de constantes y variables"

#Region "Constructor, Shared ... New"

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Contructor, de la clase
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        ' The parameterless path builds its own empty split object through the factory. Instances
        ' made this way only have data if something fills that object before ExecuteTrabajo runs.
        ObjContenidoPartirArchivos = PartirArchivosCQS.CreateNew()
    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Crea una nueva instancia de la clase
    ''' </summary>
    ''' <returns>Devuelve una instancia a la clase</returns>
    ''' <remarks></remarks>
    Shared Function CreateNew() As PartirGenerarInformesCQS
        ' Goes through the protected constructor, so callers outside the class hierarchy can only
        ' get a parameterless instance through this factory.
        Dim ObjPartirArchivos = New PartirGenerarInformesCQS
        Return ObjPartirArchivos
    End Function

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Contructor, para actualizar el objeto de trabajo
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(paramObjPartirArchivos As PartirArchivosCQS)
        ' Stores a new PartirArchivosCQS built from the argument, not the argument itself. Dispose
        ' therefore acts on the object created here, not directly on the caller's instance.
        ObjContenidoPartirArchivos = New PartirArchivosCQS(paramObjPartirArchivos)
    End Sub

#End Region ' "Constructor, Shared ... New"

#Region "Save de las secuencias BAT"

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Genera el texto, con la instrucción COPY para generar el fichero unido (para archivos BAT)
    ''' usando los objetos de contenido del tipo {FileInfo} de la parte 1 a la n
    ''' </summary>
    ''' <remarks></remarks>
    Protected Shared Function GenerarTextoInstruccionCopyParaFicheroBat(
        paramNombreFicheroOriginal As IO.FileInfo
    ) As String

        ' Asks for the name of the part with index 0. Only its file name, with the run of digits
        ' turned into a wildcard, is used. The text that follows relies on that name containing
        ' PatronCeros literally.
        Dim objFI = ParteArchivosFuncionesComunes.GenerarNombreFicheroDeUnaParteMultipart(
            paramNombreFicheroOriginal.Directory,
            paramNombreFicheroOriginal,
            0
        )
        ' Keeps only the file name without the directory. The generated copy command therefore
        ' resolves both source and target relative to the command prompt's current directory, so
        ' it must run inside the parts directory.
        Dim nombreFicheroComandosPartidos = System.IO.Path.GetFileName(objFI.FullName)
        Dim PatronDeCeros = ParteArchivosFuncionesComunes.PatronCeros
        ' Turns every zero of the pattern into a single-character wildcard while keeping its
        ' length. For example, if the pattern were "0000", it becomes "????".
        Dim PatronInterrogacion = PatronDeCeros.Replace("0", "?")
        ' Replaces every occurrence of the zero pattern in the name, including one inside the
        ' original name itself if it happens to contain it. A name such as "datos.0000" would
        ' become "datos.????", matching every numbered part.
        nombreFicheroComandosPartidos = nombreFicheroComandosPartidos.Replace(PatronDeCeros, PatronInterrogacion)

        ' Creamos el comando para unir las partes
        ' /b copies raw bytes without text-mode end-of-file handling, /y overwrites the target
        ' without asking and /v verifies what was written. Both names are quoted so names with
        ' spaces stay one argument.
        Dim resultadoUnir = String.Format(
            Globalization.CultureInfo.CurrentCulture,
            "copy /b/y {0}{1}{0} {0}{2}{0} /v",
            COMILLAS_DOBLES,
            nombreFicheroComandosPartidos,
            paramNombreFicheroOriginal.Name
        )

        ' With the wildcard source and a single destination, copy /b joins all matching parts into
        ' the one target, in the order the directory lists them. For example, a pattern of
        ' "datos.????" gives copy /b/y "datos.????" "datos" /v.
        Return resultadoUnir
    End Function

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Ejecuta una accion dentro de la clase
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExecuteTrabajo()

        ' Writes both scripts first and then the readme; each file is named from the parts
        ' directory, the original name and its own suffix.
        SaveRecuperarBatUno(ObjContenidoPartirArchivos)
        ' Both scripts are written from the same shared object, each to its own file. If any save
        ' throws, the files after it in this sequence are not written.
        SaveRecuperarBatDos(ObjContenidoPartirArchivos)
        ' The readme rebuilds the script names itself from the same suffixes instead of reading
        ' the files just written, so it only mentions them correctly while the suffixes and the
        ' ".txt" extension stay in step.
        SaveRecuperarLeeme(ObjContenidoPartirArchivos)

    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Guarda las instrucciones para recuperar el archivo en forma de lote.
    ''' </summary>
    ''' <remarks>
    ''' Este proceso no es muy estable porque construye las instrucciones asumiendo que:
    ''' El fichero original no se ha modificado de nombre,
    ''' El fichero original en la carpeta debe ser el .0000000001, el ´2 ... el 3
    ''' </remarks>
    Protected Shared Sub SaveRecuperarBatUno(paramObjetoContenidoParteArchivos As PartirArchivosCQS)
        ' The target file gets the ".txt" extension so a double click opens it as text instead of
        ' running it. The banner below tells the user to rename it to .bat first.
        Dim objFI = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(
          paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI,
          paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI,
          BAT01,
          ".txt")
        ' Only used for the echoed count of files to join. It equals the list count also written
        ' in the banner.
        Dim TotalDePartes = paramObjetoContenidoParteArchivos.ListaFicherosMultipart.Count

        ' Minimo - No debe de ser ubicado sobre el directorio destino ???
        IO.Directory.CreateDirectory(objFI.DirectoryName)

        ' False means truncate, not append, so running the split again replaces the script instead
        ' of adding a second copy of the commands to it.
        Using sw = New IO.StreamWriter(objFI.FullName, False)
            ' Stops cmd from echoing each command, so the user sees only the text of the echo
            ' lines.
            sw.WriteLine("@echo off")

            sw.WriteLine("cls")
            sw.WriteLine("echo .")
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .               !!! ATENCION !!! ")
            sw.WriteLine("echo .    Este documento es un fichero ejecutable BAT ")
            sw.WriteLine("echo .    tiene la extension txt por motivos de seguridad ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .    Esta escrito para recuperar el fichero")
            ' These WriteLine overloads treat the first string as a composite format. Any literal
            ' brace added to a line that also passes arguments must be doubled, or formatting
            ' throws.
            sw.WriteLine("echo .    [{0}]", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine("echo .    que ha sido partido (por un programa) en [{0}] partes", paramObjetoContenidoParteArchivos.ListaFicherosMultipart.Count)
            sw.WriteLine("echo .")
            sw.WriteLine("echo .    Para poder ejecutarlo hay que cambiar la extension [.txt]")
            sw.WriteLine("echo .    de este documento por la extension [.bat] ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo . *   Proceso automatico de union del fichero partido  *")
            sw.WriteLine("echo . *                                                    *")
            sw.WriteLine("echo . *   Proceso..: [Usando la instruccion MsDos Copy]    *")
            sw.WriteLine("echo . *   Autor....: Pedro 'pgx01' Ruiz Fernandez          *")
            ' The alignment {0,-20} left-pads the UTC time to 20 characters so the closing
            ' asterisk of the box lines up. A longer culture-formatted date pushes it to the
            ' right. The trailing Z marks the time as UTC.
            sw.WriteLine("echo . *   Creacion.: {0,-20}Z                 *", Date.UtcNow)
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   INSTRUCCIONES ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   No hagas nada")
            sw.WriteLine("echo .   Simplemente espera a que termine el proceso y ")
            sw.WriteLine("echo .   te pida que pulses una tecla para continuarse.")
            sw.WriteLine("echo .   Cuando lo hagas, se cerrara esta ventana")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   ATENCION ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   Tomatelo con calma porque hay que unir")
            sw.WriteLine("echo .   [{0} archivos]", TotalDePartes)
            sw.WriteLine("echo .   y el proceso tarda varios minutos")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   INICIAR EL PROCESO DE UNION")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   Evitar problemas tontos")
            sw.WriteLine("echo .   Comprobar si el fichero target existe previamente")

            ' Reused for the two generated commands, the existence test and the delete. Each is
            ' built with the name quoted by COMILLAS_DOBLES so a name with spaces stays one
            ' argument.
            Dim accion As String = Nothing

            ' If the target already exists, control jumps to :existe to delete it. Otherwise it
            ' prints a message and jumps past the delete to :continuar, so the join always starts
            ' from a missing target.
            accion = String.Format(Globalization.CultureInfo.CurrentCulture, "if exist {0}{1}{0} goto existe ", COMILLAS_DOBLES, paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine(accion)
            sw.WriteLine("echo .   No existe :-)) ")
            sw.WriteLine("goto continuar ")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            sw.WriteLine(":existe ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   El fichero existe.")
            sw.WriteLine("echo .   Inicio del proceso de borrado ")
            ' Deletes the earlier joined file. Execution then falls through into :continuar, which
            ' holds the copy command.
            accion = String.Format(Globalization.CultureInfo.CurrentCulture, "del {0}{1}{0}", COMILLAS_DOBLES, paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine(accion)
            sw.WriteLine("echo .   Borrado previo realizado.")
            sw.WriteLine("echo .")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            sw.WriteLine(":continuar ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   Uniendo el fichero:")
            sw.WriteLine("echo .")
            ' Writes the single wildcard copy built by GenerarTextoInstruccionCopyParaFicheroBat.
            ' Its result is the one the ERRORLEVEL test below reads.
            sw.WriteLine(GenerarTextoInstruccionCopyParaFicheroBat(paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI))
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            ' IF ERRORLEVEL 1 is true for any exit code of 1 or higher from the preceding copy,
            ' and sends control to :ERROR. An exit code of 0 goes straight to :FIN.
            sw.WriteLine("IF ERRORLEVEL 1 goto ERROR")
            sw.WriteLine("goto FIN")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            ' The error block has no goto at its end, so after printing the warning it falls
            ' through into :FIN. The closing pause therefore runs on both the success and the
            ' failure path.
            sw.WriteLine(":ERROR")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .  ========================================= ")
            sw.WriteLine("echo .   ERROR == ERROR == ERROR ")
            sw.WriteLine("echo .   Ha habido algun error ")
            sw.WriteLine("echo .   Posiblemente el fichero no se ha generado correctamente  ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            ' The shared end point of both paths. The pause keeps the console window open until a
            ' key is pressed, so the messages can be read when the script is run by double click.
            sw.WriteLine(":FIN")
            sw.WriteLine("echo .")
            sw.WriteLine("pause . Pulsa cualquier tecla para cerrar esta ventana")
            sw.WriteLine(" ")
            sw.Flush()

        End Using    ' Sw

    End Sub


    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Guarda las instrucciones para recuperar el archivo en forma de lote.
    ''' </summary>
    ''' <remarks>
    ''' Este proceso es mas tolerante a los cambios, porque las instrucciones:
    ''' 1) A 'Int negative' no requiere un orden definido de los ficheros porque va añadiendo por las partes que va leyendo
    ''' 2) Las partes se van uniendo en el orden en que se lean
    ''' </remarks>
    Protected Shared Sub SaveRecuperarBatDos(paramObjetoContenidoParteArchivos As PartirArchivosCQS)
        ' Same naming scheme as the first script but with the BAT02 suffix, so both scripts and
        ' the readme end up side by side with names that differ only in the suffix.
        Dim objFI = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(
          paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI,
          paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI,
          BAT02,
          ".txt")
        ' Only used in the echoed count. Both it and the banner come from the same list, so they
        ' always agree.
        Dim TotalDePartes = paramObjetoContenidoParteArchivos.ListaFicherosMultipart.Count

        ' Minimo - No debe de ser ubicado sobre el directorio destino ???
        IO.Directory.CreateDirectory(objFI.DirectoryName)

        ' Overwrites any script left by an earlier run, like the other save methods.
        Using sw = New IO.StreamWriter(objFI.FullName, False)
            sw.WriteLine("@echo off")

            sw.WriteLine("cls")
            sw.WriteLine("echo .")
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .               !!! ATENCION !!! ")
            sw.WriteLine("echo .    Este documento es un fichero ejecutable BAT ")
            sw.WriteLine("echo .    tiene la extension txt por motivos de seguridad ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .    Esta escrito para recuperar el fichero")
            sw.WriteLine("echo .    [{0}]", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine("echo .    que ha sido partido (por un programa) en [{0}] partes", paramObjetoContenidoParteArchivos.ListaFicherosMultipart.Count)
            sw.WriteLine("echo .")
            sw.WriteLine("echo .    Para poder ejecutarlo hay que cambiar la extension [.txt]")
            sw.WriteLine("echo .    de este documento por la extension [.bat] ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo . *   Proceso automatico de union del fichero partido  *")
            sw.WriteLine("echo . *                                                    *")
            sw.WriteLine("echo . *   Proceso..: [Usando la instruccion MsDos Copy]    *")
            sw.WriteLine("echo . *   Autor....: Pedro 'pgx01' Ruiz Fernandez          *")
            sw.WriteLine("echo . *   Creacion.: {0,-20}Z                 *", Date.UtcNow)
            sw.WriteLine("echo . ******************************************************")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   INSTRUCCIONES ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   No hagas nada")
            sw.WriteLine("echo .   Simplemente espera a que termine el proceso y ")
            sw.WriteLine("echo .   te pida que pulses una tecla para continuarse.")
            sw.WriteLine("echo .   Cuando lo hagas, se cerrara esta ventana")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   ATENCION ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   Tomatelo con calma porque hay que unir")
            sw.WriteLine("echo .   [{0} archivos]", TotalDePartes)
            sw.WriteLine("echo .   y el proceso tarda varios minutos")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   INICIAR EL PROCESO DE UNION")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   Evitar problemas tontos")
            sw.WriteLine("echo .   Comprobar si el fichero target existe previamente")

            ' Holds the existence test and the delete command, the same ones the first script
            ' writes, so both scripts treat an existing target the same way.
            Dim accion As String = Nothing

            accion = String.Format(Globalization.CultureInfo.CurrentCulture, "if exist {0}{1}{0} goto existe ", COMILLAS_DOBLES, paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine(accion)
            sw.WriteLine("echo .   No existe :-)) ")
            sw.WriteLine("goto continuar ")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            sw.WriteLine(":existe ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .   El fichero existe.")
            sw.WriteLine("echo .   Inicio del proceso de borrado ")
            accion = String.Format(Globalization.CultureInfo.CurrentCulture, "del {0}{1}{0}", COMILLAS_DOBLES, paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine(accion)
            sw.WriteLine("echo .   Borrado previo realizado.")
            sw.WriteLine("echo .")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            sw.WriteLine(":continuar ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .  Iniciando el proceso de unir el fichero:")
            sw.WriteLine("echo .")

            ' The first part is copied alone to create the target, which needs at least one entry
            ' in ListaFicherosMultipart. An empty list makes this index throw before the loop is
            ' reached.
            Dim objParteFI = paramObjetoContenidoParteArchivos.ListaFicherosMultipart(0)
            sw.WriteLine("echo .")
            sw.WriteLine("echo . -- Tratando la parte [{0}]", objParteFI.Name)
            ' Unlike the wildcard version, this copy has no /v. The part's name comes from the
            ' list, so the join order is exactly the list order, not the directory listing order.
            sw.WriteLine("copy /b/y {0}{1}{0} {0}{2}{0} ", COMILLAS_DOBLES, objParteFI.Name, paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)

            ' Appends the remaining parts in list order. For 3 parts, p0 is first copied to T,
            ' then T+p1 is written back to T, then T+p2. With a single part, the range is 1 To 0
            ' and nothing is appended.
            For IterarPartes = 1 To paramObjetoContenidoParteArchivos.ListaFicherosMultipart.Count - 1
                objParteFI = paramObjetoContenidoParteArchivos.ListaFicherosMultipart(IterarPartes)
                sw.WriteLine("echo .")
                sw.WriteLine("echo . -- Tratando la parte [{0}]", objParteFI.Name)
                ' Index {1} is the target and {2} the part. The command copy /b target + part
                ' target concatenates both in binary mode and writes the result back over the
                ' target.
                sw.WriteLine("copy /b/y {0}{1}{0} + {0}{2}{0} {0}{1}{0} ", COMILLAS_DOBLES, paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name, objParteFI.Name)
            Next ' objParteFI

            sw.WriteLine(" ")
            sw.WriteLine(" ")

            ' ERRORLEVEL here holds the exit code of the command that ran last, that is, the final
            ' copy written by the loop, or the first copy when there is only one part.
            sw.WriteLine("IF ERRORLEVEL 1 goto ERROR")
            sw.WriteLine("goto FIN")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            sw.WriteLine(":ERROR")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .  ========================================= ")
            sw.WriteLine("echo .   ERROR == ERROR == ERROR ")
            sw.WriteLine("echo .   Ha habido algun error ")
            sw.WriteLine("echo .   Posiblemente el fichero no se ha generado correctamente  ")
            sw.WriteLine("echo .")
            sw.WriteLine("echo .")
            sw.WriteLine(" ")
            sw.WriteLine(" ")

            sw.WriteLine(":FIN")
            sw.WriteLine("echo .")
            sw.WriteLine("pause . Pulsa cualquier tecla para cerrar esta ventana")
            sw.WriteLine(" ")
            sw.Flush()

        End Using    ' Sw

    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Guarda un documento con la información del proceso y
    ''' las instrucciones para recuperar el archivo original.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Shared Sub SaveRecuperarLeeme(paramObjetoContenidoParteArchivos As PartirArchivosCQS)
        Dim objFI = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(
          paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI,
          paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI,
          BAT_LEEME,
          ".txt")
        ' Read here in the same way as in the two script writers. The readme text below reports
        ' the part count through ReadOnly_NumeroDePartesEnQueSeDivideElFichero instead.
        Dim TotalDePartes = paramObjetoContenidoParteArchivos.ListaFicherosMultipart.Count

        ' Minimo - No debe de ser ubicado sobre el directorio destino ???
        IO.Directory.CreateDirectory(objFI.DirectoryName)

        ' The readme, unlike the two scripts, contains no batch commands. Only the copy command in
        ' step b3 is meant to be typed by the user.
        Using sw = New IO.StreamWriter(objFI.FullName, False)
            sw.WriteLine("-------------------------------------------------------")
            sw.WriteLine(" Información sobre el proceso de division de ficheros")
            sw.WriteLine("      y sobre cómo recuperar el archivo original ")
            sw.WriteLine("------------------------------------------------------")
            ' The "u" format writes the universal sortable form ending in Z. It is applied to
            ' UtcNow, so the value is already UTC.
            sw.WriteLine("Fecha UTC ....: {0} ", Date.UtcNow.ToString("u", Globalization.CultureInfo.CurrentCulture))
            ' "F" is the current culture's full date and long time pattern, so this line's layout
            ' depends on the machine's regional settings.
            sw.WriteLine("Fecha Local...: {0} ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
            sw.WriteLine("Descripción...: ")
            sw.WriteLine(" * Mediante un programa se ha partido un fichero grande")
            sw.WriteLine("   en varias partes mas pequeñas.")
            sw.WriteLine(" * Cada una de las partes tiene un nombre similar")
            sw.WriteLine("   que solo se diferencia por su numero de orden")
            sw.WriteLine(" * Este documento indica la forma de usar el sistema operativo,")
            sw.WriteLine("   (Concretamente con la instrucción Copy),")
            sw.WriteLine("   para unir las partes y recuperar el fichero original")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine("------------------------------------")
            sw.WriteLine("Información del proceso")
            sw.WriteLine("Nombre del fichero original .. [{0}] ", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Name)
            sw.WriteLine("Nombre Completo fichero....... [{0}] ", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.FullName)
            ' Written exactly as the split object holds it. It is meant for checking the rejoined
            ' file against the original.
            sw.WriteLine("Valor Hash Md5 ............... [{0}] ", paramObjetoContenidoParteArchivos.ValorHashMd5FicheroOriginal)
            sw.WriteLine("La ruta de salida es ......... [{0}] ", paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI.FullName)
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine(" - ----")
            ' The alignment {0,10} right-aligns each number in a 10-character column, so the
            ' bracketed values line up down the report.
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.TamañoDeUnaParteSolicitadoPorElClienteEnBytes, "Bytes, Tamaño de cada parte solicitado por el cliente ")
            ' In Visual Basic, / is floating-point division. The result is a Double, and it prints
            ' with decimals when the calculated size is not an exact multiple. For example,
            ' 1048576 / 65536 gives 16.
            Dim AuxMultiBuffer = paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes / ParteArchivosFuncionesComunes.TamañoBuffer

            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes, Tamaño calculado de cada parte en que se divide el fichero     ")
            sw.WriteLine(" -  {0, 10}      {1}", "", "Es el valor que se usará para dividir el fichero en partes.  ")
            sw.WriteLine(" -  {0, 10}      {1}", "", "Es el múltiplo inferior del buffer mas próximo ")
            sw.WriteLine(" -  {0, 10}      {1}", "", "al tamaño solicitado por el cliente. ")
            sw.WriteLine(" -  {0, 10}      {1} [{2} * {3}]", "", "En este caso, corresponde a la operación ", AuxMultiBuffer, ParteArchivosFuncionesComunes.TamañoBuffer)
            sw.WriteLine(" - [{0,10}] - {1}", ParteArchivosFuncionesComunes.TamañoBuffer, "Tamaño del Buffer")
            sw.WriteLine(" - [{0,10}] - {1}", AuxMultiBuffer, "Es el multiplicador (calculado) del buffer para ")
            sw.WriteLine(" -  {0,10}       {1}", "", " obtener el tamaño calculado  de cada parte ")
            sw.WriteLine(" - ----")
            ' The report takes every part except the last to have the calculated size, and writes
            ' the literal 1 as the leftover count on the next line. It always shows one leftover
            ' part, whatever its size.
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1, "Numero de partes con tamaño calculado   ")
            sw.WriteLine(" - [{0,10}] - {1}", 1, "Numero de partes Sobrantes  ")
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero, "Numero de partes en que se dividirá el fichero                 ")
            sw.WriteLine(" - ----")
            ' FileInfo.Length throws FileNotFoundException if the original file no longer exists,
            ' so the original must still be in place when the readme is written.
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Length, "Tamaño total de bytes del fichero ")
            ' Suma de bytes
            Dim SumaBytesPartesMasTamañoCalculado = paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes * (paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1)
            sw.WriteLine(" - [{0,10}] - ({1} * {2}) - {3}",
                         SumaBytesPartesMasTamañoCalculado, paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1, paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes en las partes con tamaño calculado")

            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes, "Bytes en la parte sobrante ")
            ' Adds the last part's size to the full-size total. Continuing the example, 8388608 +
            ' 1611392 = 10000000, which matches a 10000000-byte original and prints the OK line.
            Dim AuxSumaBytes = SumaBytesPartesMasTamañoCalculado + paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes
            sw.WriteLine(" - [{0,10}] - {1}", AuxSumaBytes, "Bytes sumas de bytes  ")
            If AuxSumaBytes = paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Length Then
                sw.WriteLine(" - Los números coinciden -- OK")
            Else
                ' The difference is the original length minus the sum. It is positive when the
                ' parts hold fewer bytes than the original and negative when they hold more.
                sw.WriteLine(" - PROBLEMAS - Hay una diferencia de [{0}] bytes", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Length - AuxSumaBytes)
            End If
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine("------------------------------------")
            sw.WriteLine("¿Cómo recuperar el archivo original?")
            sw.WriteLine("------------------------------------")
            sw.WriteLine(" ")
            sw.WriteLine("A) PROCESO AUTOMATICO")
            sw.WriteLine("------------------------------------")
            sw.WriteLine(" ")

            ' Rebuilt with the same directory, original file, suffix and extension as in
            ' SaveRecuperarBatUno. Only .Name is kept, so the readme lists the file name that
            ' script received.
            Dim NombreBat1 = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(
                paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI,
                paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI,
                BAT01,
                ".txt").Name

            ' Same as above for the second script. If the suffix or extension changes in
            ' SaveRecuperarBatDos, this call must change with it, or the readme names a file that
            ' does not exist.
            Dim NombreBat2 = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(
                paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI,
                paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI,
                BAT02,
                ".txt").Name

            sw.WriteLine("- a1) Busca los ficheros llamados  ")
            sw.WriteLine("    -> [{0}] ", NombreBat1)
            sw.WriteLine("    -> [{0}] ", NombreBat2)
            sw.WriteLine("")
            sw.WriteLine(" - a2) Cambia la extension de cualquiera de ellos a Bat ")
            sw.WriteLine(" - a3) Haz doble click, y deja que se ejecuten hasta que finalice")
            sw.WriteLine("       Tómatelo con calma porque si el fichero es grande el proceso tarda ")
            sw.WriteLine(" - a4) Si todo va bien al final tendrás el fichero original reunido ")
            sw.WriteLine("")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine("B) PROCESO MANUAL")
            sw.WriteLine("------------------------------------")
            sw.WriteLine(" ")
            sw.WriteLine("  **  Nota **")
            sw.WriteLine("      Este procedimiento requiere poseer ciertos conocimientos ")
            sw.WriteLine("      de sistemas, realizar la tarea sin prisas y escribir")
            sw.WriteLine("      despacio y con cuidado las instrucciones")
            sw.WriteLine(" ")
            sw.WriteLine(" - b1) Abre una ventana de 'Símbolo de sistema'")
            sw.WriteLine("       Para ello realiza la siguiente secuencia de instrucciones")
            sw.WriteLine("       Pulsa -> 'botón de inicio' -> 'Todos los programas' -> ")
            sw.WriteLine("             -> 'Accesorios' -> 'Símbolo del sistema'")
            sw.WriteLine(" ")
            sw.WriteLine(" - b2) Escribe ( en la ventana del sistema) la orden")
            sw.WriteLine(" ")
            ' Gives the full path of the parts directory. The copy command in step b3 uses names
            ' without a path and only works from there.
            sw.WriteLine("      [ cd {0}  ]", paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI.FullName)
            sw.WriteLine(" ")
            sw.WriteLine("     Para situarte en el directorio donde ")
            sw.WriteLine("     están los ficheros partidos")
            sw.WriteLine(" ")
            sw.WriteLine("  **  Nota **")
            sw.WriteLine("      Puedes hacer una comprobación de que estas en ")
            sw.WriteLine("      el directorio correcto escribiendo la instrucción  [Dir]")
            sw.WriteLine(" ")
            sw.WriteLine(" - b3) Escribe (en la ventana del sistema) la instrucción siguiente")
            sw.WriteLine(" ")
            ' Reuses the wildcard copy text of the first script, so the manual step and the
            ' automatic script join the parts in the same way.
            sw.WriteLine("       {0}  [enter] ", GenerarTextoInstruccionCopyParaFicheroBat(paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI))
            sw.WriteLine(" ")
            sw.WriteLine(" - b4) Si has hecho todo bien se generara el archivo unido ")
            sw.WriteLine(" -     Aunque observaras que este proceso es bastante lento ")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.WriteLine(" /Eof Informe")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
            sw.Flush()

        End Using    ' Sw

    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Crea un informe de tamaño con la información de los numeros del fichero
    ''' </summary>
    ''' <remarks></remarks>
    Protected Shared Sub SaveInformeNumeros(paramObjetoContenidoParteArchivos As PartirArchivosCQS)

        ' Uses a fixed "InformeTrabajo" suffix instead of a class constant. Like the other
        ' reports, it goes next to the parts through GenerarNombreFicheroParaInformes.
        Dim objFI = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(
          paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI,
          paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI,
          "InformeTrabajo",
          ".txt")

        ' Minimo - No debe de ser ubicado sobre el directorio destino ???
        IO.Directory.CreateDirectory(objFI.DirectoryName)

        ' There is no explicit Flush here. Disposing the writer at End Using flushes and closes
        ' it.
        Using sw = New IO.StreamWriter(objFI.FullName, False)
            sw.WriteLine()
            sw.WriteLine()
            sw.WriteLine("****************************************************************")
            sw.WriteLine("*   Proceso de partición de un fichero en trozos mas pequeños  *")
            sw.WriteLine("****************************************************************")
            sw.WriteLine()
            sw.WriteLine()
            ' ToString("F") without a provider uses the current culture. The format {0,-16}
            ' left-aligns the label in 16 characters.
            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
            sw.WriteLine()
            sw.WriteLine()
            ' Prints a "Problema" text instead of the path when the original file is Nothing. The
            ' size section further down reads NombreFicheroOriginalFI.Length without such a check.
            If paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI Is Nothing Then
                sw.WriteLine(" - {0,-25}: [{1}]", "Fichero original", "Problema - tiene un valor NULL")
            Else
                sw.WriteLine(" - {0,-25}: [{1}]", "Fichero original", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.FullName)
            End If
            ' Same check for the output directory, so the header still gets written when the
            ' directory was never set.
            If paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI Is Nothing Then
                sw.WriteLine(" - {0,-25}: [{1}]", "Ruta de salida", "Problema - tiene un valor NULL")
            Else
                sw.WriteLine(" - {0,-25}: [{1}]", "Ruta de salida", paramObjetoContenidoParteArchivos.DirectorioConLosFicherosMultipartDI.FullName)
            End If
            sw.WriteLine(" - {0,-25}: [{1}]", "Valor Hash Md5 (original)", paramObjetoContenidoParteArchivos.ValorHashMd5FicheroOriginal)
            sw.WriteLine()
            sw.WriteLine()
            sw.WriteLine("Información...: ")
            sw.WriteLine()
            sw.WriteLine(" - ----")
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.TamañoDeUnaParteSolicitadoPorElClienteEnBytes, "Bytes, Tamaño de cada parte solicitado por el cliente ")
            ' Floating division again, as in the readme, so the multiplier appears with decimals
            ' when the sizes do not divide exactly.
            Dim AuxMultiBuffer = paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes / ParteArchivosFuncionesComunes.TamañoBuffer

            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes, Tamaño calculado de cada parte en que se divide el fichero     ")
            sw.WriteLine(" -  {0, 10}      {1}", "", "Es el valor que se usará para dividir el fichero en partes.  ")
            sw.WriteLine(" -  {0, 10}      {1}", "", "Es el múltiplo inferior del buffer mas próximo ")
            sw.WriteLine(" -  {0, 10}      {1}", "", "al tamaño solicitado por el cliente. ")
            sw.WriteLine(" -  {0, 10}      {1} [{2} * {3}]", "", "En este caso, corresponde a la operación ", AuxMultiBuffer, ParteArchivosFuncionesComunes.TamañoBuffer)
            sw.WriteLine(" - [{0,10}] - {1}", ParteArchivosFuncionesComunes.TamañoBuffer, "Tamaño del Buffer")
            sw.WriteLine(" - [{0,10}] - {1}", AuxMultiBuffer, "Es el multiplicador (calculado) del buffer para ")
            sw.WriteLine(" -  {0,10}       {1}", "", " obtener el tamaño calculado  de cada parte ")
            sw.WriteLine(" - ----")
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1, "Numero de partes con tamaño calculado   ")
            sw.WriteLine(" - [{0,10}] - {1}", 1, "Numero de partes Sobrantes  ")
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero, "Numero de partes en que se dividirá el fichero                 ")
            sw.WriteLine(" - ----")
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Length, "Tamaño total de bytes del fichero ")
            ' Suma de bytes
            Dim SumaBytesPartesMasTamañoCalculado = paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes * (paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1)
            sw.WriteLine(" - [{0,10}] - ({1} * {2}) - {3}",
                         SumaBytesPartesMasTamañoCalculado, paramObjetoContenidoParteArchivos.ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1, paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes en las partes con tamaño calculado")
            sw.WriteLine(" - [{0,10}] - {1}", paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes, "Bytes en la parte sobrante ")
            Dim AuxSumaBytes = SumaBytesPartesMasTamañoCalculado + paramObjetoContenidoParteArchivos.ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes
            sw.WriteLine(" - [{0,10}] - {1}", AuxSumaBytes, "Bytes sumas de bytes  ")
            ' Equality gives the OK line. Otherwise the signed difference is printed, as in
            ' SaveRecuperarLeeme.
            If AuxSumaBytes = paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Length Then
                sw.WriteLine(" - Los números coinciden -- OK")
            Else
                sw.WriteLine(" - PROBLEMAS - Hay una diferencia de [{0}] bytes", paramObjetoContenidoParteArchivos.NombreFicheroOriginalFI.Length - AuxSumaBytes)
            End If
            sw.WriteLine(" /Eof")
        End Using    ' Sw

    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Indica que se ha invocado desde el mismo procediemiento {Dispose} 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            ' Only becomes True through Dispose. It does not show whether the split object was
            ' actually released, since it is also set when paramQuienMeLLama is False.
            Return campoDisposedValue
        End Get
    End Property

#End Region ' "Save de las secuencias BAT"

#Region "IDisposable Support - Elimina los recursos que se hayan creado."

    ''' <summary>
    ''' The flag is set before any release, so repeated calls do nothing. The owned split object is
    ''' disposed only when paramQuienMeLLama is True, which is the value the public Dispose passes.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then
                If ObjContenidoPartirArchivos IsNot Nothing Then
                    ObjContenidoPartirArchivos.Dispose()
                    ' Clearing the field keeps it from being disposed twice. It also means
                    ' ExecuteTrabajo, which reads this field, cannot be used after Dispose.
                    ObjContenidoPartirArchivos = Nothing
                End If
            End If
        End If
    End Sub

    ' Código agregado por Visual Basic para implementar correctamente el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(bDisposing As Boolean).
        Dispose(True)
        ' Tells the garbage collector not to call a finalizer for this instance, since cleanup has
        ' already run through Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class  ' Class PartirGenerarInformesCQS
