' Models a storage size as a quantity plus a unit from LocalUnidadesCapacidadE, with an optional
' comment. TamañosPredefinidosLandavel is an observable list of fixed presets, starting with a
' zero-size entry, that can be bound to a list control. ToBytes turns a size into a byte count,
' using decimal factors for KB, MB and GB and binary factors for KiB, MiB and GiB. Parse goes the
' other way, picking a binary unit by comparing the byte count with fixed thresholds. ToString
' gives column-aligned text for display.
Option Strict On
Imports System.Collections.ObjectModel
Imports System.Globalization

Public Class TamañosPredefinidosLandavel
    Inherits System.Collections.ObjectModel.ObservableCollection(Of TamañoPredefinido)

    Public Sub New()

        ' This zero-quantity entry heads the list, and ToBytes gives 0 for it.
        Me.Add(New TamañoPredefinido(pcantidad:=0.0, punidad:=LocalUnidadesCapacidadE.KB, pcomentario:="-- None --"))

        Me.Add(New TamañoPredefinido(pcantidad:=750, punidad:=LocalUnidadesCapacidadE.KB, pcomentario:="3,5" & ControlChars.Quote & " Floppy Disk"))
        Me.Add(New TamañoPredefinido(pcantidad:=1.44, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:="3,5" & ControlChars.Quote & " Floppy Disk"))
        Me.Add(New TamañoPredefinido(pcantidad:=5.0, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:="E-Mail"))
        Me.Add(New TamañoPredefinido(pcantidad:=50.0, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:=""))
        Me.Add(New TamañoPredefinido(pcantidad:=200.0, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:="Sky drive"))
        Me.Add(New TamañoPredefinido(pcantidad:=250.0, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:="Sky drive"))
        Me.Add(New TamañoPredefinido(pcantidad:=650.0, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:="Cd - Rom"))
        Me.Add(New TamañoPredefinido(pcantidad:=700.0, punidad:=LocalUnidadesCapacidadE.MB, pcomentario:="Cd - Rom"))
        ' These two entries share a comment but use different units: 4.375 GiB is 4,697,620,480
        ' bytes, while 4.5 GB is 4,500,000,000 bytes.
        Me.Add(New TamañoPredefinido(pcantidad:=4.375, punidad:=LocalUnidadesCapacidadE.GiB, pcomentario:="DVD - 4,5 GB "))
        Me.Add(New TamañoPredefinido(pcantidad:=4.5, punidad:=LocalUnidadesCapacidadE.GB, pcomentario:="DVD - 4,5 GB "))

    End Sub


End Class

Public Class TamañoPredefinido

    Public Property Cantidad As Double
    Public Property Unidad As LocalUnidadesCapacidadE
    Public Property Comentario As String

    ''' <summary>
    ''' This constructor is private, and Parse reaches it through its object initializer.
    ''' </summary>
    Private Sub New()
        Cantidad = 0.0
        Unidad = LocalUnidadesCapacidadE.KB
    End Sub

    Public Sub New(ByVal pcantidad As Double, ByVal punidad As LocalUnidadesCapacidadE, pcomentario As String)
        Cantidad = 0.0
        Unidad = LocalUnidadesCapacidadE.KB
        Cantidad = pcantidad
        Unidad = punidad
        Me.Comentario = pcomentario
    End Sub

    Public Sub New(pcantidad As Double, punidad As LocalUnidadesCapacidadE)
        Me.New(pcantidad, punidad, String.Empty)
    End Sub

    Public Overrides Function ToString() As String
        ' The quantity is right-aligned in 7 characters with two decimals in the current culture,
        ' and the unit name in 5. With a dot separator, 650 MB with comment "Cd - Rom" gives "
        ' 650.00    MB [Cd - Rom]".
        Return String.Format(CultureInfo.CurrentCulture, "{0,7:###0.00} {1,5} [{2}]", Cantidad, Unidad, Comentario)
    End Function

    Public Function ToBytes() As Long
        Dim salida As Long = 0

        ' The 1.44 MB preset maps to a fixed byte count instead of the 1,440,000 that the MB
        ' branch would give.
        If (Cantidad = 1.44) AndAlso (Unidad = LocalUnidadesCapacidadE.MB) Then
            salida = 1458176
        End If

        ' Zero means the special case did not match. A zero quantity also falls through, and the
        ' Select still yields 0.
        If salida = 0 Then

            Select Case Unidad
                Case LocalUnidadesCapacidadE.KB
                    salida = CLng(Cantidad * 1000)
                Case LocalUnidadesCapacidadE.KiB
                    salida = CLng(Cantidad * 1024)
                Case LocalUnidadesCapacidadE.MB
                    salida = CLng(Cantidad * 1000 * 1000)
                Case LocalUnidadesCapacidadE.MiB
                    salida = CLng(Cantidad * 1024 * 1024)
                Case LocalUnidadesCapacidadE.GB
                    salida = CLng(Cantidad * 1000 * 1000 * 1000)
                Case LocalUnidadesCapacidadE.GiB
                    salida = CLng(Cantidad * 1024 * 1024 * 1024)
                ' The Byte unit, which Parse returns for 1024 bytes or less, has its own
                ' branch.
                Case LocalUnidadesCapacidadE.Byte
                    salida = CLng(Cantidad)
                Case Else
                    ' Any unit outside the listed values throws.
                    Throw New System.ComponentModel.InvalidEnumArgumentException
            End Select
        End If

        Return salida
    End Function

    Public Shared Function Parse(paramNumeroBytes As Double) As TamañoPredefinido

        ' Negative inputs are clamped, so they come back as 0 Byte.
        If (paramNumeroBytes < 0) Then paramNumeroBytes = 0

        Dim slida As Double = paramNumeroBytes
        Dim unidades As LocalUnidadesCapacidadE = LocalUnidadesCapacidadE.Byte
        ' Each nested test replaces the previous unit: 2,048 gives 2 KiB and 3,145,728 gives 3
        ' MiB, while values up to 1,024 stay in Byte.
        If (paramNumeroBytes > 1024) Then
            slida = paramNumeroBytes / 1024
            unidades = LocalUnidadesCapacidadE.KiB
            If (paramNumeroBytes > 1000 * 1000) Then
                slida = paramNumeroBytes / (1024 * 1024)
                unidades = LocalUnidadesCapacidadE.MiB
                If (paramNumeroBytes > 1024 * 1024 * 1024) Then
                    slida = paramNumeroBytes / (1024 * 1024 * 1024)
                    unidades = LocalUnidadesCapacidadE.GiB
                End If
            End If
        End If

        Dim salida As New TamañoPredefinido With {
            .Cantidad = slida,
            .Unidad = unidades,
            .Comentario = String.Empty
        }

        Return salida
    End Function
End Class
