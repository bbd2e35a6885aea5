' Fills a Crystal Reports document from a SQL query and adjusts it before display.
' CR_ProcessReport runs Sql_Report over the ADODB connection string and loads the report file at
' Path. It then sets formula fields from the first row of Sql_Ubound through CR_UBoundReport and
' logs the subreports on via Logon, using the server, database, user and password parsed from the
' same connection string. Finally it binds the rows and rewrites decimal places through
' CR_FormatReport. Results are the characters 0 (no rows), 1 (done) or 2 (error), and problems
' along the way are shown in message boxes.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports elvavelBLComunesCE
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports System.Text


Public Class elvavelCommonReport
    Private OBD As New VSQL
    Private oRs1 As SqlDataReader
    Private TSql As New StringBuilder
    Private Psql As String
    ''' <summary>
    ''' Status codes used by the CR_ functions: 0 when the query returns no rows, 1 when the work
    ''' finished, 2 on an error.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"

    ''' <summary>
    ''' Filled by separa_strConexion from StrConexionODBC and read by Logon to build the Crystal
    ''' connection info.
    ''' </summary>
    Private User As String
    Private Pwd As String
    Private Server As String
    Private StDB As String

    Public Path As String
    Public ConexionGL As SqlConnection
    Public StrConexionODBC As String
    Public Sql_Report As String
    Public Sql_Ubound As String
    ''' <summary>
    ''' Two-column table of decimal rules for CR_FormatReport: column 0 is a decimal count found in
    ''' the report design, column 1 the count to show instead. MaxDec caps the result, with 0
    ''' meaning no cap.
    ''' </summary>
    Public ParamDec(,) As Integer
    Public MaxDec As Integer
    Public Empresa As String

    Public Function CR_ProcessReport(ByRef Report As ReportDocument) As Char
        'Procesa la consulta y le pasa los resultados al reporte
        Dim CrRs As New Recordset
        Dim CrCn As New Connection
        Dim Adp As OleDb.OleDbDataAdapter
        Dim CrDdt As System.Data.DataTable
        Dim ReturnValue As Char


        Try
        ' A CommandTimeout of 0 lets the ADODB query run without a time limit.
        CrCn.CommandTimeout = 0
        CrCn.Open(StrConexionODBC)

        CrRs = CrCn.Execute(Sql_Report)
        CrDdt = New DataTable("Recordset")
        Adp = New OleDbDataAdapter
        ' Copies the recordset into the DataTable that becomes the report source (Mono's
        ' OleDbDataAdapter cannot fill from a recordset).
        CrDdt.Merge(CrRs)
        If Not IsNothing(CrDdt) Then 'Se pudo lee la consulta
            ' With zero rows the report is not loaded and 0 is returned. Report is ByRef, so on
            ' success the caller receives the newly loaded document.
            If CrDdt.Rows.Count > 0 Then
                'Cargando el reporte
                Report = New ReportDocument
                ' The report file must be loaded before CR_UBoundReport, because that step writes
                ' into its formula fields.
                Report.Load(Path)
                'Cargando los UnBound  
                If Not Sql_Ubound = "" Then
                    ReturnValue = CR_UBoundReport(Report)
                End If
                ' ReturnValue starts as Chr(0), so when Sql_Ubound is blank this test does not
                ' fire. Formula or formatting errors only show a message, and the function still
                ' returns 1.
                If ReturnValue = ReturnErr Then
                    MsgBox("Error al leer variables UnBound ", MsgBoxStyle.Information, "Raltaren ERP - Comercial")
                End If
                ' The data source is set only when the subreport logon succeeds. Otherwise the
                ' report returns "2" with no data bound.
                If Logon(Report) Then
                    Report.SetDataSource(CrDdt)
                    Report.Refresh() ' se mueve a proceso
                Else
                    Return ReturnErr
                End If
                ' Formatting runs after the data source is set and only when a ParamDec table was
                ' assigned.
                If Not IsNothing(ParamDec) Then
                    If IsNothing(MaxDec) Then MaxDec = 2
                    ReturnValue = CR_FormatReport(Report)
                End If
                If ReturnValue = ReturnErr Then
                    MsgBox("Error al establecer formato del reporte ", MsgBoxStyle.Information, "Raltaren ERP - Comercial")
                End If
                CrDdt.Clear()
                CrCn.Close()
                Return ReturnOk
            Else
                CrDdt.Clear()
                CrCn.Close()
                Return ReturnVac
            End If
        Else
            CrDdt.Clear()
            CrCn.Close()
            Return ReturnErr
        End If
        Finally
            ' The Finally block closes the recordset and connection only if they are still open.
            ' This covers the early return of 2 after a failed logon as well as the branches that
            ' already closed them.
            If Not IsNothing(CrRs) AndAlso CrRs.State = ObjectStateEnum.adStateOpen Then CrRs.Close()
            If CrCn.State = ObjectStateEnum.adStateOpen Then CrCn.Close()
        End Try

    End Function

    Private Function SetDBLogonForReport(ByVal myConnectionInfo As ConnectionInfo, ByVal myReportDocument As ReportDocument) As Boolean
        'Asigna el Logon del OBD a cada tabla del reporte
        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables = myReportDocument.Database.Tables
        Try
            For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In myTables
                Dim myTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = myTable.LogOnInfo
                myTableLogonInfo.ConnectionInfo = myConnectionInfo
                myTable.ApplyLogOnInfo(myTableLogonInfo)
            Next
        Catch
            MsgBox(Err.Number & ": " & Err.Description)
            Return False
        End Try
        Return True
    End Function

    Private Function SetDBLogonForSubreports(ByVal myConnectionInfo As ConnectionInfo, ByVal myReportDocument As ReportDocument) As Boolean
        'Asigna el Logon del OBD a cada tabla del reporte
        Dim mySections As CrystalDecisions.CrystalReports.Engine.Sections = myReportDocument.ReportDefinition.Sections
        Try
            For Each mySection As CrystalDecisions.CrystalReports.Engine.Section In mySections
                Dim myReportObjects As CrystalDecisions.CrystalReports.Engine.ReportObjects = mySection.ReportObjects

                For Each myReportObject As CrystalDecisions.CrystalReports.Engine.ReportObject In myReportObjects
                    If myReportObject.Kind = ReportObjectKind.SubreportObject Then
                        Dim mySubreportObject As SubreportObject = CType(myReportObject, SubreportObject)
                        Dim myReportDocument2 As ReportDocument = mySubreportObject.OpenSubreport(mySubreportObject.SubreportName)

                        SetDBLogonForReport(myConnectionInfo, myReportDocument2)
                    End If
                Next
            Next
        Catch
            MsgBox(Err.Number & ": " & Err.Description)
            Return False
        End Try
        Return True
    End Function

    Public Function CR_UBoundReport(ByRef report As ReportDocument) As Char
        'Carga los UnBound bajo el nombre de "UB_[UnBound]"
        Dim Field As Integer
        ' ConexionGL must already be open, since SqlCommand.ExecuteReader does not open it. A
        ' timeout of 0 sets no time limit.
        Dim CrRs As New SqlCommand
        CrRs.CommandText = Sql_Ubound
        CrRs.Connection = ConexionGL
        CrRs.CommandTimeout = 0
        Dim Dtr1 As SqlDataReader = CrRs.ExecuteReader()
        If Not IsNothing(Dtr1) Then 'Se pudo lee la consulta
            ' Only the first row is read. Each column is matched to a formula field of the same
            ' name, and that formula is set to the value in double quotes, a string literal: a
            ' column Titulo holding Ventas makes the formula text "Ventas". Columns without a
            ' matching formula are skipped silently by the empty Catch.
            If Dtr1.Read Then
                For Field = 0 To Dtr1.FieldCount - 1
                    Try
                        report.DataDefinition.FormulaFields.Item("" & Dtr1.GetName(Field) & "").Text = """" & Dtr1.Item("" & Dtr1.GetName(Field) & "") & """"
                    Catch ex As Exception

                    End Try
                Next Field
                Dtr1.Close()
                CrRs = Nothing
                Return ReturnOk
            Else
                Dtr1.Close()
                CrRs = Nothing
                Return ReturnVac
            End If
        Else
            Dtr1.Close()
            CrRs = Nothing
            Return ReturnErr
        End If
    End Function

    'Funcion que ajusta el número de decimales a mostrar
    Private Function CR_FormatReport(ByVal Report As ReportDocument) As Char
        'formatea el número de decimales
        Dim Secc As Integer, Obj As Integer
        Dim Fld As FieldObject
        Dim CpoUtil As Boolean
        Dim i As Integer

        ' Sections are visited from index 1, so the section at index 0 is not reformatted. Only
        ' number and currency field objects are changed.
        For Secc = 1 To Report.ReportDefinition.Sections.Count - 1
            'Para cada Seccion
            For Obj = 0 To Report.ReportDefinition.Sections(Secc).ReportObjects.Count - 1
                'Para cada Objeto
                If Report.ReportDefinition.Sections(Secc).ReportObjects(Obj).Kind = CrystalDecisions.Shared.ReportObjectKind.FieldObject Then
                    'Si el objeto reportado es del tipo Campo  ""ReportObjectKind.FieldObject"" (vbno lo es)
                    Fld = CType(Report.ReportDefinition.Sections(Secc).ReportObjects(Obj), CrystalDecisions.CrystalReports.Engine.FieldObject)
                    'Determina si es un campo numérico
                    If Fld.DataSource.ValueType = FieldValueType.NumberField Or Fld.DataSource.ValueType = FieldValueType.CurrencyField Then
                        'Recorre los valores de Correción de decimales permitidos por el sistema
                        Dim UBR As Integer
                        UBR = UBound(ParamDec, 1)
                        ' ParamDec rows are tried in order against the current decimal count, so a
                        ' later row can match again after a change: with rows (2,4) and (4,3), a
                        ' field designed with 2 places ends with 3.
                        For i = 0 To UBR
                            If Fld.FieldFormat.NumericFormat.DecimalPlaces = ParamDec(i, 0) Then
                                'Si los decimales son iguales a la linea de los valores de decimales y dólares 
                                Fld.FieldFormat.NumericFormat.DecimalPlaces = ParamDec(i, 1)
                                ' The rounding value is 11 minus the new decimal count, so 2
                                ' places gives 9, the same pairing the MaxDec cap uses below.
                                Fld.FieldFormat.NumericFormat.RoundingFormat = CType(11 - ParamDec(i, 1), RoundingFormat)
                                Fld.FieldFormat.NumericFormat.DecimalPlaces = ParamDec(i, 1)
                            End If
                        Next
                        ' A field still above MaxDec is set to 2 places rather than to MaxDec:
                        ' with MaxDec 3, a field left at 4 places ends with 2.
                        If Fld.FieldFormat.NumericFormat.DecimalPlaces > MaxDec And Not MaxDec = 0 Then
                            Fld.FieldFormat.NumericFormat.DecimalPlaces = CType(2, Short)
                            Fld.FieldFormat.NumericFormat.RoundingFormat = CType(9, RoundingFormat)
                            Fld.FieldFormat.NumericFormat.DecimalPlaces = CType(2, Short)
                        End If
                    End If
                End If
            Next
        Next
        ' Always 1. Exceptions from the Crystal objects are not caught here and pass out to the
        ' caller.
        Return ReturnOk

    End Function

    Public Sub DetSeparadores(ByRef Miles As String, ByRef Decimales As String)
        'Obtiene los decimales según la confuguracion regional
        Dim cadena As String
        Dim N As Integer
        ' Formatting 8001 with the Standard format writes the culture's grouping and decimal
        ' separators: under en-US it gives 8,001.00. The character after 8 is therefore the
        ' thousands separator, and the character after the first 1 is the decimal separator. An
        ' argument is left unchanged when its digit is not found.
        cadena = Format("8001", "standard")
        N = InStr(cadena, "8")
        If N > 0 Then
            Miles = Mid(cadena, N + 1, 1)
        End If
        N = InStr(cadena, "1")
        If N > 0 Then
            Decimales = Mid(cadena, N + 1, 1)
        End If
    End Sub

    Public Function Logon(ByVal cr As ReportDocument) As Boolean
        'Carga las clases Logon del reporte
        Dim SObj As SubreportObject
        Dim ROb As ReportObject
        Dim myConnectionInfo As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo

        ' Only subreports get the parsed logon here; the main report's rows come from
        ' SetDataSource in CR_ProcessReport. The first subreport whose tables fail ApplyLogon
        ' makes the whole logon return False.
        Try
            separa_strConexion()
            myConnectionInfo.ServerName = Server
            myConnectionInfo.DatabaseName = StDB
            myConnectionInfo.UserID = User
            myConnectionInfo.Password = Pwd

            For Each ROb In cr.ReportDefinition.ReportObjects
                If ROb.Kind = ReportObjectKind.SubreportObject Then
                    SObj = CType(ROb, SubreportObject)
                    If Not Me.ApplyLogon(cr.OpenSubreport(SObj.SubreportName), myConnectionInfo) Then
                        Return False
                    End If
                End If
            Next
            myConnectionInfo = Nothing
            Return True
        Catch
            MsgBox(Err.Number & ": " & Err.Description)
            Return False
        End Try
    End Function

    Private Sub separa_strConexion()
        Try
            Dim str As String
            Dim cadena As String() = Split(Me.StrConexionODBC, ";")
            For Each str In cadena
                ' Keys are found by case-sensitive substring search in the order SERVER, UID, PWD,
                ' DATABASE. IndexOf is zero-based and Mid one-based, so adding 2 starts right
                ' after the equals sign: in SERVER=abc the sign is at 6 and Mid starts at 8,
                ' giving abc. A key that never appears keeps its previous value.
                If str.IndexOf("SERVER") >= 0 Then
                    Server = Mid(str, str.IndexOf("=") + 2)
                ElseIf str.IndexOf("UID") >= 0 Then
                    User = Mid(str, str.IndexOf("=") + 2)
                ElseIf str.IndexOf("PWD") >= 0 Then
                    Pwd = Mid(str, str.IndexOf("=") + 2)
                ElseIf str.IndexOf("DATABASE") >= 0 Then
                    StDB = Mid(str, str.IndexOf("=") + 2)
                End If
            Next
        Catch
            MsgBox(Err.Number & ": " & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the connection info to each table and tests it. A reachable table has its Location
    ''' set to its own name, while the first unreachable table ends the loop with False. The
    ''' function has no declared type and returns a Boolean as Object, which Logon tests with Not.
    ''' </summary>
    Private Function ApplyLogon(ByVal cr As ReportDocument, ByVal ci As CrystalDecisions.Shared.ConnectionInfo)
        Dim tli As TableLogOnInfo
        Try
            Dim tbl As Table
            For Each tbl In cr.Database.Tables
                tli = tbl.LogOnInfo
                tli.ConnectionInfo = ci
                tbl.ApplyLogOnInfo(tli) ' apply the (below set) connection info to the reports tables

                If tbl.TestConnectivity = True Then
                    tbl.Location = tbl.Name
                Else
                    tbl.ApplyLogOnInfo(tli)
                    Return False
                End If

            Next
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
        Return True
    End Function

End Class
