Imports System.Data.SqlClient
Imports System.IO
Imports Xunit
Imports CrystalDecisions.CrystalReports.Engine

Public Class CommonReportTests

    <Fact>
    Public Sub CR_ProcessReport_corrige_los_decimales_con_una_sola_fila_de_ParamDec()
        ' The report path points at a temporary text file. Its single line names the field Total
        ' with 4 decimals, and the Finally block deletes the file.
        Dim sRpt As String = Path.GetTempFileName()
        File.WriteAllLines(sRpt, {"Campo=Total#4"})
        Dim b As New SqlConnectionStringBuilder(TestDb.ConnectionString)
        ' ParamDec has a single row, {4, 2}, and MaxDec is 4. The field's format is expected to
        ' end up with 2 decimal places.
        Dim oRep As New welreLix.elvavelCommonReport With {
            .Path = sRpt, .Sql_Report = "select 1.23456 as Total", .ParamDec = New Integer(,) {{4, 2}}, .MaxDec = 4,
            .StrConexionODBC = "SERVER=" & b.DataSource & ";UID=" & b.UserID & ";PWD=" & b.Password & ";DATABASE=" & b.InitialCatalog}
        Dim oReport As ReportDocument = Nothing
        Try
            ' On success CR_ProcessReport returns the character "1". It hands the loaded report
            ' back through its argument, which the next lines read.
            Assert.Equal("1"c, oRep.CR_ProcessReport(oReport))
            Dim oCampo As FieldObject = CType(oReport.ReportDefinition.Sections(1).ReportObjects(0), FieldObject)
            Assert.Equal(2, oCampo.FieldFormat.NumericFormat.DecimalPlaces)
            Assert.Equal(9, CInt(oCampo.FieldFormat.NumericFormat.RoundingFormat))
        Finally
            File.Delete(sRpt)
        End Try
    End Sub

End Class
