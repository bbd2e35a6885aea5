' Stand-in for CrystalDecisions.CrystalReports.Engine (Crystal Reports cannot be had here). It renders
' no layout: a report is the data that SetDataSource hands it, shown by the viewer in a grid and
' printed by PrintToPrinter as plain text lines, under the report's name and the formula values set.
' A report file (.rpt) is plain text, one "Key=Value" a line; a line starting with ' is a comment:
'   Comentario=<the report's comments, e.g. EtiCliente=Cliente;EtiPeriodo=Periodo>
'   Formula=<name>              a formula field that the callers may set
'   Campo=<column>[#decimals]   a field of the details section, numeric when decimals are given
' The file holds no tables or subreports: the data comes only through SetDataSource.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Implements IDisposable

        Public ReadOnly Property SummaryInfo As New SummaryInfo
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property PrintOptions As New PrintOptions

        Friend Nombre As String = ""
        Friend Datos As DataTable

        Public Sub Load(ByVal filename As String)
            filename = RutaLocal(filename)
            Nombre = Path.GetFileNameWithoutExtension(filename)
            ReportDefinition.Sections.Add(New Section)  ' the report header
            ReportDefinition.Sections.Add(New Section)  ' the details
            For Each linea As String In File.ReadAllLines(filename)
                Dim i As Integer = linea.IndexOf("="c)
                If linea.StartsWith("'") OrElse i < 0 Then Continue For
                Dim valor As String = linea.Substring(i + 1)
                Select Case linea.Substring(0, i).Trim().ToUpperInvariant()
                    Case "COMENTARIO"
                        SummaryInfo.ReportComments = valor
                    Case "FORMULA"
                        DataDefinition.FormulaFields.Add(New FormulaFieldDefinition With {.Name = valor.Trim()})
                    Case "CAMPO"
                        Dim p() As String = valor.Split("#"c)
                        Dim f As New FieldObject With {.Name = p(0).Trim()}
                        If p.Length > 1 Then
                            f.DataSource.ValueType = FieldValueType.NumberField
                            f.FieldFormat.NumericFormat.DecimalPlaces = CInt(p(1))
                        End If
                        ReportDefinition.Sections(1).ReportObjects.Add(f)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' A path written with "\" names the same file on this machine; a file name differing only in
        ''' case from the one on disk is taken as that file.
        ''' </summary>
        Friend Shared Function RutaLocal(ByVal ruta As String) As String
            ruta = ruta.Replace("\"c, Path.DirectorySeparatorChar)
            Dim dir As String = Path.GetDirectoryName(ruta)
            If File.Exists(ruta) OrElse Not Directory.Exists(dir) Then Return ruta
            For Each f As String In Directory.GetFiles(dir)
                If String.Equals(Path.GetFileName(f), Path.GetFileName(ruta), StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return ruta
        End Function

        ''' <summary>
        ''' Writes the report as a report file of the stand-in: its comments, formulas and fields.
        ''' </summary>
        Public Sub SaveAs(ByVal filename As String)
            Dim l As New List(Of String) From {"Comentario=" & SummaryInfo.ReportComments}
            For Each f As FormulaFieldDefinition In DataDefinition.FormulaFields
                l.Add("Formula=" & f.Name)
            Next
            For Each f As FieldObject In ReportDefinition.ReportObjects.OfType(Of FieldObject)()
                l.Add("Campo=" & f.Name & If(f.DataSource.ValueType = FieldValueType.StringField, "", "#" & f.FieldFormat.NumericFormat.DecimalPlaces))
            Next
            File.WriteAllLines(RutaLocal(filename), l)
        End Sub

        Public Sub SetDataSource(ByVal dataTable As DataTable)
            Datos = dataTable.Copy()
        End Sub

        ''' <summary>
        ''' Nothing to read again: the data came with SetDataSource.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        ''' <summary>
        ''' The stand-in's report files hold no subreports, so there is none to open.
        ''' </summary>
        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            Throw New ArgumentException("El informe no tiene el subinforme " & subreportName)
        End Function

        ''' <summary>
        ''' The lines that the report shows above its data: its name and each formula that was set,
        ''' its quotes removed.
        ''' </summary>
        Friend Function Encabezado() As List(Of String)
            Dim l As New List(Of String) From {Nombre}
            For Each f As FormulaFieldDefinition In DataDefinition.FormulaFields
                Dim t As String = f.Text
                If t.Length >= 2 AndAlso t.StartsWith("""") AndAlso t.EndsWith("""") Then t = t.Substring(1, t.Length - 2).Replace("""""", """")
                If t <> "" Then l.Add(f.Name & ": " & t)
            Next
            Return l
        End Function

        ''' <summary>
        ''' The display format of a column: "N" and its decimals when a numeric field of that name
        ''' is in the report.
        ''' </summary>
        Friend Function Formato(ByVal columna As String) As String
            For Each o As ReportObject In ReportDefinition.ReportObjects
                Dim f As FieldObject = TryCast(o, FieldObject)
                If f IsNot Nothing AndAlso String.Equals(f.Name, columna, StringComparison.OrdinalIgnoreCase) AndAlso f.DataSource.ValueType <> FieldValueType.StringField Then
                    Return "N" & f.FieldFormat.NumericFormat.DecimalPlaces
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Prints the heading and the data as text, one row a line, on the printer that PrintOptions
        ''' names (the default printer when empty). The page range is not applied: every page prints.
        ''' </summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            Dim lineas As List(Of String) = Encabezado()
            lineas.Add("")
            If Datos IsNot Nothing Then
                Dim ancho(Datos.Columns.Count - 1) As Integer
                Dim formatos As String() = Datos.Columns.Cast(Of DataColumn).Select(Function(c) Formato(c.ColumnName)).ToArray()
                Dim filas As New List(Of String())
                filas.Add(Datos.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
                For Each r As DataRow In Datos.Rows
                    filas.Add(Datos.Columns.Cast(Of DataColumn).Select(Function(c) Texto(r(c), formatos(c.Ordinal))).ToArray())
                Next
                For Each f As String() In filas
                    For c As Integer = 0 To f.Length - 1
                        ancho(c) = Math.Min(30, Math.Max(ancho(c), f(c).Length))
                    Next
                Next
                For Each f As String() In filas
                    lineas.Add(String.Join("  ", f.Select(Function(v, c) Left(v, ancho(c)).PadRight(ancho(c)))))
                Next
            End If
            Dim siguiente As Integer = 0
            Using doc As New PrintDocument, letra As New Font(FontFamily.GenericMonospace, 8)
                If PrintOptions.PrinterName <> "" Then doc.PrinterSettings.PrinterName = PrintOptions.PrinterName
                doc.PrinterSettings.Copies = CShort(nCopies)
                doc.PrinterSettings.Collate = collated
                AddHandler doc.BeginPrint, Sub() siguiente = 0
                AddHandler doc.PrintPage,
                    Sub(s, e)
                        Dim y As Single = e.MarginBounds.Top
                        Do While siguiente < lineas.Count AndAlso y + letra.GetHeight(e.Graphics) <= e.MarginBounds.Bottom
                            e.Graphics.DrawString(lineas(siguiente), letra, Brushes.Black, e.MarginBounds.Left, y)
                            y += letra.GetHeight(e.Graphics)
                            siguiente += 1
                        Loop
                        e.HasMorePages = siguiente < lineas.Count
                    End Sub
                doc.Print()
            End Using
        End Sub

        Friend Shared Function Texto(ByVal valor As Object, ByVal formato As String) As String
            If formato <> "" AndAlso TypeOf valor Is IFormattable Then Return DirectCast(valor, IFormattable).ToString(formato, Nothing)
            Return If(IsDBNull(valor), "", valor.ToString())
        End Function

        Public Sub Close()
            Datos = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class SummaryInfo
        Public Property ReportComments As String = ""
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class FormulaFieldDefinitions
        Inherits List(Of FormulaFieldDefinition)

        ''' <summary>
        ''' A name that the report does not hold throws, as the callers expect.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal fieldName As String) As FormulaFieldDefinition
            Get
                Dim f As FormulaFieldDefinition = Find(Function(x) String.Equals(x.Name, fieldName, StringComparison.OrdinalIgnoreCase))
                If f Is Nothing Then Throw New ArgumentException("El informe no tiene la fórmula " & fieldName)
                Return f
            End Get
        End Property
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String = ""
        Public Property Text As String = ""
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections

        ''' <summary>
        ''' The objects of every section, in section order.
        ''' </summary>
        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Dim todos As New ReportObjects
                For Each s As Section In Sections
                    todos.AddRange(s.ReportObjects)
                Next
                Return todos
            End Get
        End Property
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public MustInherit Class ReportObject
        Public Property Name As String = ""
        Public MustOverride ReadOnly Property Kind As ReportObjectKind
    End Class

    Public Class FieldObject
        Inherits ReportObject
        Public ReadOnly Property DataSource As New FieldDefinition
        Public ReadOnly Property FieldFormat As New FieldFormat

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.FieldObject
            End Get
        End Property
    End Class

    Public Class FieldDefinition
        Public Property ValueType As FieldValueType = FieldValueType.StringField
    End Class

    Public Class FieldFormat
        Public ReadOnly Property NumericFormat As New NumericFieldFormat
    End Class

    Public Class NumericFieldFormat
        Public Property DecimalPlaces As Integer
        Public Property RoundingFormat As RoundingFormat
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public Property SubreportName As String = ""

        ''' <summary>
        ''' The stand-in's report files hold no subreports, so there is none to open.
        ''' </summary>
        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            Throw New ArgumentException("El informe no tiene el subinforme " & subreportName)
        End Function

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.SubreportObject
            End Get
        End Property
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    ''' <summary>
    ''' A table of a report that reads its own data. The stand-in's report files hold none.
    ''' </summary>
    Public Class Table
        Public Property Name As String = ""
        Public Property Location As String = ""
        Public ReadOnly Property LogOnInfo As New TableLogOnInfo

        Public Sub ApplyLogOnInfo(ByVal logonInfo As TableLogOnInfo)
            Me.LogOnInfo.ConnectionInfo = logonInfo.ConnectionInfo
        End Sub

        Public Function TestConnectivity() As Boolean
            Dim ci As ConnectionInfo = LogOnInfo.ConnectionInfo
            Try
                Using cn As New SqlConnection(New SqlConnectionStringBuilder With {.DataSource = ci.ServerName, .InitialCatalog = ci.DatabaseName, .UserID = ci.UserID, .Password = ci.Password}.ConnectionString)
                    cn.Open()
                End Using
                Return True
            Catch ex As SqlException
                Return False
            End Try
        End Function
    End Class

End Namespace
