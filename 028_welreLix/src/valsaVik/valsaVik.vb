' Gathers shared helpers for a data-loading program. It reads INI values, appends lines to log
' files, fills connection-string templates, searches collections and XML, builds fixed-width text,
' parses dates and converts values between database results and SQL text. Most methods are Shared
' and report failure through the shared _ErrorFound and _Status fields, so any caller sees the
' result of the last method that set them, whatever the instance. The instance methods
' CopyTreeFiles and ChangeAttrTree walk a directory tree recursively. They also copy their error
' message to the per-instance _iStatus. Sql2Vb and Vb2Sql form a pair: a zero for a missing date
' and "S"/"N" booleans produced by one are understood by the other.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Data
Imports System.Text
Imports System.Collections
Imports System.Text.RegularExpressions

Namespace valsaVik
Public Class valsaVik


#Region "Declaraciones"
    ''' <summary>
    ''' Shared by every caller and instance. Each method that sets this also sets _Status, so read
    ''' both right after the call of interest.
    ''' </summary>
    Private Shared _ErrorFound As Boolean = False
    Private Shared _Status As String = ""

    Public Enum enFrecType
        ftMinutes
        ftHours
        ftDays
        ftWeeks
        ftMonths
    End Enum

    Public Enum enTypePersist
        tpDataEngine
        tpFileSystem
    End Enum

    ''' <summary>
    ''' The numeric order matters: ToLog skips a message whose level is numerically above the
    ''' configured log level.
    ''' </summary>
    Public Enum enNivelLog
        nlAlto = 2
        nlMedio = 1
        nlBajo = 0
        nlNulo = -1
    End Enum

    ''' <summary>
    ''' CopyTreeFiles raises this once per directory, just before it starts copying that directory's
    ''' files.
    ''' </summary>
    Public Event NextCopyDir(ByVal sMsg As String)
    ''' <summary>
    ''' Per-instance copy of the last error from CopyTreeFiles or ChangeAttrTree, so one instance's
    ''' message survives another caller overwriting the shared _Status.
    ''' </summary>
    Private _iStatus As String = ""

#End Region

#Region "Propiedades"

    Public Shared ReadOnly Property ErrorFound() As Boolean
        Get
            Return _ErrorFound
        End Get
    End Property

    Public Shared ReadOnly Property Status() As String
        Get
            Return _Status
        End Get
    End Property

    Public ReadOnly Property iStatus() As String
        Get
            Return _iStatus
        End Get
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' The key is upper-cased and always looked up in the "Conexion" section. On an IniFile error,
    ''' the IniFile message is copied into _Status and "" is returned, so an empty result alone does
    ''' not mean failure.
    ''' </summary>
    Public Function FindVarIniValue(ByVal sVarName As String, ByVal sFilePath As String) As String
        Dim s As String = ""
        _ErrorFound = False
        Try
            sVarName = sVarName.ToUpper
            s = IniFile.GetString("Conexion", sVarName, "", sFilePath)
            If IniFile.ErrorFound Then
                _ErrorFound = True
                _Status = IniFile.Status
                Return ""
            End If
            Return s
        Catch ex As Exception
            _Status = ex.Message
            Return ""
        End Try
    End Function

    Public Shared Function FileExists(ByVal sPathFile As String) As Boolean
        Dim bResult As Boolean = True
        Try
            ' File.Exists returns False rather than throwing for directories, inaccessible paths
            ' and malformed paths, so the Catch is rarely reached.
            If Not File.Exists(sPathFile) Then bResult = False
        Catch ex As Exception
            bResult = False
            _Status = ex.Message
        End Try
        Return bResult

    End Function

    ''' <summary>
    ''' Returns the "empty" value of the argument's type, using the CLR name from Type.Name (String,
    ''' Double, Int32, DateTime and so on). A value whose name is not listed in the Select gets
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetEmptyTypeValue(ByVal Value As [Object]) As Object
        Dim zDate As DateTime
        Dim oResult As [Object] = Nothing


        'Si no tiene valor: se retorna Nothing
        If Value Is Nothing Then
            Exit Function
        End If

        Select Case Value.GetType.Name
            Case "String"
                oResult = [String].Empty
            Case "Double", "Integer", "Long"
                oResult = 0
            Case "Date", "DateTime"
                ' zDate is never assigned, so this is the default DateTime (year 1, January 1,
                ' midnight).
                oResult = zDate
        End Select
        Return oResult
    End Function

    ''' <summary>
    ''' Appends one ASCII line to a log file and returns False on any I/O error. The failure is also
    ''' recorded in the shared status.
    ''' </summary>
    Public Shared Function ToLog(ByVal Nivel As enNivelLog, ByVal s As String, Optional ByVal LogLevel As enNivelLog = enNivelLog.nlAlto, Optional ByVal DspNow As Boolean = True, Optional ByVal sFilename As String = "", Optional ByVal path As String = "", Optional ByVal logPath As String = "") As Boolean
        Dim Success As Boolean = True

        Dim fs As Stream
        Dim mArray As Byte()


        Try
            _ErrorFound = False
            _Status = ""

            If sFilename.Trim.Length = 0 Then
                sFilename = "LogApp"
            End If


            'Exit si el nivel del mensaje supera el nivel de log
            If Nivel > LogLevel Then
                Return Success
            End If

            'Setear path de log
            If logPath.Trim.Length = 0 Then
                logPath = "\"
            End If

            ' A non-empty path wins over logPath. If both are empty, "\" is used, which is the
            ' root of the current drive.
            If path.Trim.Length = 0 Then
                path = logPath
            Else
                logPath = path
            End If

            ' The file name is appended directly, so path must end with a separator. Example: path
            ' "C:\logs\" and no file name give "C:\logs\LogApp.log". A name such as "run.txt"
            ' keeps its own extension.
            path &= sFilename & IIf(sFilename.IndexOf(".") < 0, ".log", "")

            'Si viene vacio s, no se escribe nada
            If s.Trim.Length = 0 Then Return Success

            ' Now is converted with the current culture's date format, so the timestamp text
            ' varies with the machine settings.
            s = IIf(DspNow, Now & "; ", "") & s & Environment.NewLine

            'Abrir file para apertura y Escritura (Write) con acceso exclusivo
            fs = New FileStream(path, FileMode.Append, FileAccess.Write, FileShare.None, s.Length - 1)

            'Write file
            mArray = New Byte(s.Length - 1) {}
            ' ASCII encoding writes '?' for any character outside 0–127, such as accented letters.
            mArray = System.Text.Encoding.ASCII.GetBytes(s)
            fs.Write(mArray, 0, mArray.Length)
            fs.Flush()
            fs.Close()

        Catch ex As Exception
            Success = False
            _ErrorFound = True
            _Status = ex.Message
        End Try

        Return Success


    End Function


    'Funcion que determina el String de Conexion
    'strStringConn: String de conexion que viene de la BD
    'strServer: Nombre del servidor
    'strDataBase: Nombre del base de datos
    'strUser: Usuario
    'strPsw: Password
    Public Shared Function SetStringConnection(ByVal strStringConn As String, ByVal strServer As String, _
                                                 ByVal strDp As String, ByVal strDataBase As String, _
                                                 ByVal strUser As String, ByVal strPsw As String, _
                                                    Optional ByVal strDataSource As String = "") As String

        ' Placeholders in brackets are replaced with literal values, so a value that itself
        ' contains ';' or '=' changes the meaning of the resulting string.
        Dim sStringConn As String = strStringConn


        If strDp.Trim.Length = 0 Then strDp = "SqlClient"
        If Trim(strStringConn) = "" Then
            ' The default template has no [DataProvider] or [DataSource] slot. strDp and
            ' strDataSource therefore only matter when the caller supplies a template containing
            ' them. Example: server "srv1" and database "Ventas" give "Server=srv1;
            ' Database=Ventas; uid=...; pwd=...; Persist Security Info=False".
            strStringConn = "Server=[Server]; Database=[Database]; uid=[UserId]; pwd=[Pwd]; Persist Security Info=False"
            sStringConn = strStringConn
        End If

        'Verificar si Puedo usar un string no vacio
        If Trim(strStringConn) <> "" Then
            sStringConn = sStringConn.Replace("[Server]", strServer)
            sStringConn = sStringConn.Replace("[DataProvider]", strDp)
            sStringConn = sStringConn.Replace("[UserId]", strUser)
            sStringConn = sStringConn.Replace("[Pwd]", strPsw)
            sStringConn = sStringConn.Replace("[Database]", strDataBase)
            ' [DataSource] falls back to the server name when no separate data source is given.
            If Trim(strDataSource) = "" Then
                strDataSource = strServer
            End If
            sStringConn = sStringConn.Replace("[DataSource]", strDataSource)
        End If


        Return sStringConn
    End Function

    ''' <summary>
    ''' Same template filling as SetStringConnection, for an OLAP provider string. [DataSource]
    ''' always receives the server name, and no user or password is filled in.
    ''' </summary>
    Public Shared Function SetStringConnectionOLAP(ByVal strStringConn As String, _
                                                ByVal strServer As String, _
                                                ByVal strDataBase As String, Optional ByVal strDp As String = "") As String

        Dim sStringConn As String = strStringConn

        If strDp.Trim.Length = 0 Then strDp = "MSOLAP.3"
        If Trim(strStringConn) = "" Then
            strStringConn = "Provider=[DataProvider];User ID=;Data Source=[Server];Initial Catalog=[Database];Persist Security Info=False;"
            sStringConn = strStringConn
        End If

        'Verificar si Puedo usar un string no vacio
        If Trim(strStringConn) <> "" Then
            sStringConn = sStringConn.Replace("[Server]", strServer)
            sStringConn = sStringConn.Replace("[DataProvider]", strDp)
            sStringConn = sStringConn.Replace("[Database]", strDataBase)
            sStringConn = sStringConn.Replace("[DataSource]", strServer)
        End If

        Return sStringConn

    End Function

    ''' <summary>
    ''' Detects a key by attempting the keyed lookup. Collection throws when the key is absent, and
    ''' that exception is turned into False.
    ''' </summary>
    Public Shared Function ExistInCollection(ByVal oColl As Collection, ByVal sIndex As String) As Boolean
        Dim bRet As Boolean = True

        Try
            If oColl IsNot Nothing Then
                Dim o As Object = oColl(sIndex)
            End If
        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first item whose Codigo equals sCodigo, or -1. Codigo is
    ''' read by late binding, so any item without that member throws at run time.
    ''' </summary>
    Public Shared Function GetIndexInCollection(ByVal oColl As Collection, ByVal sCodigo As String) As Integer
        Dim i As Integer = -1
        Dim x As Integer = 0
        Dim oItem As Object
        For Each oItem In oColl
            x += 1
            If sCodigo = oItem.Codigo Then
                i = x
                Exit For
            End If
        Next

        Return i
    End Function

    ''' <summary>
    ''' The position returned is 1-based even for an ArrayList. Subtract 1 before indexing the list
    ''' with it.
    ''' </summary>
    Public Shared Function GetIndexInCollection(ByVal oList As ArrayList, ByVal sCodigo As String) As Integer
        Dim i As Integer = -1
        Dim x As Integer = 0
        Dim oItem As Object
        For Each oItem In oList
            x += 1
            If sCodigo = oItem.Codigo Then
                i = x
                Exit For
            End If
        Next

        Return i
    End Function

    ''' <summary>
    ''' Unlike GetIndexInCollection, iIdx here is 0-based and can be used directly as a list index.
    ''' Every element must be a cCodDesc, or the CType cast throws.
    ''' </summary>
    Public Shared Function ExistInListCodDesc(ByVal oList As ArrayList, ByVal sCodigo As String, Optional ByRef iIdx As Integer = 0) As Boolean
        Dim bResult As Boolean = False
        Dim oCodDesc As cCodDesc
        iIdx = -1

        Dim j As Integer = 0
        For j = 0 To oList.Count - 1
            oCodDesc = CType(oList(j), cCodDesc)
            If sCodigo = oCodDesc.Codigo Then
                bResult = True
                iIdx = j
                Exit For
            End If
        Next
        Return bResult
    End Function

    ''' <summary>
    ''' Collection indexes start at 1, and removing item 1 shifts the others down. Removing index 1
    ''' repeatedly therefore empties it whatever the count.
    ''' </summary>
    Public Shared Function ClearCollection(ByRef oColl As Collection) As Boolean
        Dim i As Integer
        Dim bResult As Boolean = True

        If oColl Is Nothing Then Return bResult

        i = 1
        Do While oColl.Count > 0
            oColl.Remove(i)
        Loop

        Return bResult

    End Function


    Public Shared Function DecodeXml(ByVal strEncXml As String) As String
        Dim strDecXml As String

        ' Only &lt; and &gt; are decoded; other entities stay as they are.
        strDecXml = strEncXml.Replace("&lt;", "<")
        strDecXml = strDecXml.Replace("&gt;", ">")

        Return strDecXml
    End Function

    ''' <summary>
    ''' Runs the XPath against the document and takes the first match. A missing node and an empty
    ''' node both return "".
    ''' </summary>
    Public Shared Function GetInnerText(ByVal strPath As String, ByVal odoc As XmlDocument) As String
        Dim oNode As XmlNode
        Dim strRes As String = ""

        oNode = odoc.SelectSingleNode(strPath)
        If oNode IsNot Nothing Then
            strRes = oNode.InnerText
        End If

        Return strRes
    End Function

    ''' <summary>
    ''' Builds the new element in a separate throwaway document, then imports it into oXmlDoc,
    ''' because a node can only be appended to the document that owns it. sName must be a valid XML
    ''' element name, or LoadXml throws. If sPathParent matches nothing, AppendChild is called on
    ''' Nothing and throws.
    ''' </summary>
    Public Shared Function AppendXmlChild(ByRef oXmlDoc As XmlDocument, ByVal sPathParent As String, ByVal sName As String) As XmlNode
        Dim oXmlDocToAppend As New XmlDocument
        Dim oXmlNodeToAppend As XmlNode
        Dim oXmlNodeParent As XmlNode

        oXmlDocToAppend.LoadXml("<" & sName & "></" & sName & ">")
        oXmlNodeToAppend = oXmlDocToAppend.SelectSingleNode(sName)
        oXmlNodeParent = oXmlDoc.SelectSingleNode(sPathParent)

        oXmlNodeToAppend = oXmlDoc.ImportNode(oXmlNodeToAppend, True)
        ' The node returned is the one now inside oXmlDoc, so callers can keep adding to it.
        oXmlNodeToAppend = oXmlNodeParent.AppendChild(oXmlNodeToAppend)
        Return oXmlNodeToAppend
    End Function

    ''' <summary>
    ''' aValues must already be allocated by the caller and large enough. This method only fills it
    ''' and never resizes it.
    ''' </summary>
    Public Shared Sub CopyValues(ByRef aValues() As String, ByVal oRow As DataRow, ByVal aFields() As String, ByVal IsSelFields As Boolean)
        Dim i, iMax As Integer

        If IsSelFields Then
            ' With selected fields, aValues(i) receives the column named aFields(i), in the order
            ' of aFields.
            iMax = aFields.GetUpperBound(0)
            For i = 0 To iMax
                aValues(i) = oRow.Item(aFields(i)).ToString
            Next
        Else
            iMax = oRow.ItemArray.Length
            ' Otherwise every column is copied in column order. A DBNull column becomes "",
            ' because DBNull.ToString returns an empty string.
            Array.Copy(Array.ConvertAll(oRow.ItemArray, Function(v) v.ToString), 0, aValues, 0, iMax)
        End If

    End Sub

    '********************** Format values ********************************

    Public Shared Function SetFormatNumber(ByVal strVal As String, ByVal iLen As Integer, Optional ByVal JustLeft As Boolean = False, Optional ByVal FmtDec As Boolean = False) As String

        Dim sResult As String = ""
        Dim strPad As String = "0"
        Dim iDec As Double
        Dim i As Integer
        Dim sb As StringBuilder
        Dim iValue As Double

        ' A non-numeric input yields "" rather than a padded string of zeros.
        If Not IsNumeric(strVal) Then Return sResult

        iValue = CDbl(strVal)

        If FmtDec Then
            ' With FmtDec, the value is rounded to two decimals and the separator is later
            ' dropped, leaving an implied two-decimal number. Example: "12.5" becomes "12.50",
            ' then "1250", and with iLen 8 the result is "00001250".
            strVal = Format(iValue, ".00")
        Else
            strVal = iValue
        End If
        iDec = CDbl(strVal)
        If FmtDec Then
            ' Mid drops the last three characters (the separator and two decimals) and re-adds the
            ' two digits, or "00" for a whole number. Example: 0.5 formats as ".50", Mid gives "",
            ' and the result is "50".
            strVal = Mid(strVal, 1, Len(strVal) - 3) & IIf(Fix(iDec) <> iDec, Right(strVal, 2), "00")
        End If

        i = Len(strVal)
        sb = New StringBuilder
        If i < iLen Then
            sb.Append(strPad, iLen - i)
            If JustLeft Then
                sResult = strVal & sb.ToString
            Else
                sResult = sb.ToString & strVal
            End If
        Else
            ' Longer values keep their rightmost iLen characters. Example: "123456" with iLen 4
            ' becomes "3456".
            If i > iLen Then
                sResult = Mid(strVal, i - iLen + 1, i)
            Else
                sResult = strVal
            End If
        End If

        Return sResult
    End Function

    'Format date from sql to diferents formats
    Public Shared Function SetFormatDate(ByVal strDate As String) As String
        Return SetFormatDate(strDate, False)
    End Function

    ''' <summary>
    ''' Returns "yyyyMMdd" by default or "dd/MM/yyyy" when bEsEng is set. IsDate and CDate parse
    ''' using the current culture's date order.
    ''' </summary>
    Public Shared Function SetFormatDate(ByVal strDate As String, ByVal bEsEng As Boolean) As String
        Dim strResult As String

        Dim oDate As Date

        strResult = Strings.Space(8)

        If IsDate(strDate) Then
            oDate = CDate(strDate)
            If Not bEsEng Then
                strResult = Format(Year(oDate), "0000") & Format(Month(oDate), "00") & Format(Day(oDate), "00")
            Else
                strResult = Format(Day(oDate), "00") & "/" & _
                            Format(Month(oDate), "00") & "/" & _
                            Format(Year(oDate), "0000")
            End If
        Else
            ' A string that is not a date is returned unchanged, so the blank eight-character
            ' value set above never reaches the caller.
            strResult = strDate
        End If
        Return strResult

    End Function

    ' Obtiene el Agno de una fecha en formato DD/MM/AAAA
    Public Shared Function GetAgno(ByVal sFecha As String) As Integer
        Dim sAgno As String
        Dim iAgno As Integer
        ' The fixed offsets assume exactly DD/MM/YYYY. A shorter string makes Substring throw,
        ' while non-digits at these positions give 0.
        sAgno = sFecha.Substring(6, 4)
        If Not Integer.TryParse(sAgno, iAgno) Then iAgno = 0
        Return iAgno
    End Function
    ' Obtiene el Mes de una fecha en formato DD/MM/AAAA
    Public Shared Function GetMes(ByVal sFecha As String) As Integer
        Dim sMes As String
        Dim iMes As Integer
        sMes = sFecha.Substring(3, 2)
        If Not Integer.TryParse(sMes, iMes) Then iMes = 0
        Return iMes
    End Function
    ' Obtiene el Dia de una fecha en formato DD/MM/AAAA
    Public Shared Function GetDia(ByVal sFecha As String) As Integer
        Dim sDia As String
        Dim iDia As Integer
        sDia = sFecha.Substring(0, 2)
        If Not Integer.TryParse(sDia, iDia) Then iDia = 0
        Return iDia
    End Function
    ' Obtiene la Hora de una hora en formato HH:MM
    Public Shared Function GetHora(ByVal sHoraMin As String) As Integer
        Dim sHora As String
        Dim iHora As Integer
        ' Reads fixed positions of HH:MM. A string shorter than five characters throws, and
        ' non-digits give 0.
        sHora = sHoraMin.Substring(0, 2)
        If Not Integer.TryParse(sHora, iHora) Then iHora = 0
        Return iHora
    End Function
    ' Obtiene los minutos de una hora en formato HH:MM
    Public Shared Function GetMinuto(ByVal sHoraMin As String) As Integer
        Dim sMinuto As String
        Dim iMinuto As Integer
        sMinuto = sHoraMin.Substring(3, 2)
        If Not Integer.TryParse(sMinuto, iMinuto) Then iMinuto = 0
        Return iMinuto
    End Function
    ' Valida una fecha en formato DD/MM/AAAA
    Public Shared Function ValidarFecha(ByVal sFecha As String) As Boolean
        Dim bResult As Boolean = False
        Dim oRe As System.Text.RegularExpressions.Regex
        ' The pattern is not anchored, so it matches anywhere inside a longer string. It also
        ' accepts mixed separators such as "01/02-2020" and does not check ranges, so "99/99/9999"
        ' passes.
        If System.Text.RegularExpressions.Regex.IsMatch(sFecha, "[0-9]{2}(/|\-)[0-9]{2}(/|\-)[0-9]{4}") Then
            bResult = True
        End If
        Return bResult
    End Function
    ' Valida una hora en formato HH:MM
    Public Shared Function ValidarHoraMin(ByVal sFecha As String) As Boolean
        Dim bResult As Boolean = False
        Dim oRe As System.Text.RegularExpressions.Regex
        ' As with ValidarFecha, this matches anywhere in the string and accepts out-of-range
        ' values such as "99:99".
        If System.Text.RegularExpressions.Regex.IsMatch(sFecha, "[0-9]{2}:[0-9]{2}") Then
            bResult = True
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Encodes a Boolean as "1" or "0" for fixed-width output.
    ''' </summary>
    Public Shared Function SetFormatFlag(ByVal Flag As Boolean) As String
        Dim strResult As String

        If Flag Then
            strResult = "1"
        Else
            strResult = "0"
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Pads with spaces to exactly iLen characters. JustLeft True puts the text first and the
    ''' spaces after it. Trailing spaces are removed before measuring, and overlong text keeps its
    ''' rightmost iLen characters.
    ''' </summary>
    Public Shared Function SetFormatString(ByVal strVal As String, ByVal iLen As Integer, Optional ByVal JustLeft As Boolean = True) As String
        Dim sResult As String
        Dim strPad As String = " "
        Dim i As Integer
        Dim sb As StringBuilder

        strVal = RTrim(strVal)
        i = Len(strVal)
        sb = New StringBuilder
        If i < iLen Then
            sb.Append(strPad, iLen - i)
            If JustLeft Then
                sResult = strVal & sb.ToString
            Else
                sResult = sb.ToString & strVal
            End If
        Else
            If i > iLen Then
                sResult = Mid(strVal, i - iLen + 1, i)
            Else
                sResult = strVal
            End If
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Returns only the directory part of the path, without a trailing separator.
    ''' </summary>
    Public Shared Function GetAppPath(ByVal sExecutablePath As String) As String
        Dim sPath As String = ""

        sPath = IO.Path.GetDirectoryName(sExecutablePath)

        Return sPath
    End Function

    ''' <summary>
    ''' Copies a directory tree. Subdirectories are handled first by calling this method
    ''' recursively, then the files of this directory are copied. The first failure is turned into
    ''' _Status and _iStatus and stops the whole copy with False.
    ''' </summary>
    Public Function CopyTreeFiles(ByVal sSourcePath As String, ByVal sDestPath As String) As Boolean
        Dim bResult As Boolean = True
        Dim sFileName, sDestFileName As String
        Dim sSep As String
        Dim aDirs() As String
        Dim DirsFirsFile As Boolean
        Dim p As Integer
        Dim sFirstFile As String
        Dim sDestSubDir As String
        Dim iDirCount, iMaxDirs As Integer
        _iStatus = ""

        Try
            sSep = System.IO.Path.DirectorySeparatorChar

            ' The destination is created before the source is checked, so a missing source can
            ' still leave an empty destination directory behind.
            If Not Directory.Exists(sDestPath) Then
                Directory.CreateDirectory(sDestPath)
            End If

            If Not Directory.Exists(sSourcePath) Then
                Throw New Exception("Directorio de origen: " + sSourcePath + ", No existe o no puede leerse")
            End If

            ' Forward slashes are converted to the platform separator so the trailing-separator
            ' trim and the path joins below use one separator.
            If sSourcePath.IndexOf("/") > 0 Then
                sSourcePath = sSourcePath.Replace("/", sSep)
            End If
            If sDestPath.IndexOf("/") > 0 Then
                sDestPath = sDestPath.Replace("/", sSep)
            End If

            ' A trailing separator is removed because every path below is joined with an added
            ' sSep.
            p = sSourcePath.LastIndexOf(sSep)
            If p = sSourcePath.Length - 1 Then
                sSourcePath = sSourcePath.Substring(0, p)
            End If

            p = sDestPath.LastIndexOf(sSep)
            If p = sDestPath.Length - 1 Then
                sDestPath = sDestPath.Substring(0, p)
            End If

            aDirs = Directory.GetDirectories(sSourcePath & sSep)
            DirsFirsFile = True
            If aDirs Is Nothing Then DirsFirsFile = False
            sFirstFile = ""
            If DirsFirsFile Then
                iMaxDirs = aDirs.GetUpperBound(0)
                If iMaxDirs < 0 Then
                    DirsFirsFile = False
                Else
                    sFirstFile = System.IO.Path.GetFileName(aDirs(0))
                End If
            End If

            iDirCount = 0
            ' Subdirectories are walked in the order returned by GetDirectories, with iDirCount
            ' pointing at the next entry of aDirs to take.
            If (sFirstFile.Trim.Length <> 0 And Not sFirstFile Is Nothing) Then
                Do While iDirCount <= iMaxDirs
                    iDirCount += 1
                    ' With Nothing as the application object, SysDoEvents returns at once, so this
                    ' call does nothing.
                    SysDoEvents(Nothing, 0)
                    If sFirstFile.Trim.Length = 0 Then
                        Continue Do
                    End If
                    'Create the sub directory in the target
                    p = sFirstFile.LastIndexOf(sSep)
                    If p > 0 Then
                        sDestSubDir = sDestPath & sSep & System.IO.Path.GetFileName(System.IO.Path.GetFileName(sFirstFile.Substring(p, sFirstFile.Length - p)))
                    Else
                        sDestSubDir = sDestPath & sSep & sFirstFile
                    End If

                    If sFirstFile.Trim.Length > 0 Then
                        If Not CopyTreeFiles(sSourcePath & sSep & sFirstFile, sDestSubDir) Then
                            ' A failed recursive copy has already written its message to the
                            ' shared Status. It is rethrown so that this level stops as well.
                            Throw New Exception(Status)
                        End If
                    Else
                        Debug.Assert(True)
                    End If
                    ' After the last subdirectory, Continue Do returns to the loop test, which is
                    ' then false and ends the walk.
                    If iDirCount > iMaxDirs Then
                        Continue Do
                    End If
                    sFirstFile = System.IO.Path.GetFileName(aDirs(iDirCount))
                    If Not sFirstFile Is Nothing Then
                        p = sFirstFile.IndexOf(".")
                        If File.Exists(sFirstFile) Or p > 0 Then
                            Continue Do
                        End If
                    Else
                        Continue Do
                    End If

                Loop
            End If


            RaiseEvent NextCopyDir("Copiando archivos desde '" & sSourcePath & "' a '" & sDestPath & "'")
            ' Dir$ keeps one enumeration state between calls. The recursive subdirectory copies
            ' therefore all finish before this file enumeration starts, and no recursion happens
            ' inside it.
            sFileName = Dir$(sSourcePath & sSep, FileAttribute.Archive)
            Do While Not sFileName Is Nothing
                If sFileName.Trim.Length > 0 Then
                    ' Only files whose Archive attribute is set are copied. Other files in the
                    ' directory are skipped.
                    If (GetAttr(sSourcePath & sSep & sFileName) And FileAttribute.Archive) = FileAttribute.Archive Then
                        'copy file
                        sDestFileName = sDestPath & sSep & sFileName
                        SysDoEvents(Nothing, 0)
                        ' An existing destination file is deleted first, because File.Copy without
                        ' an overwrite flag throws when the target exists.
                        If File.Exists(sDestFileName) Then File.Delete(sDestFileName)
                        File.Copy(sSourcePath & sSep & sFileName, sDestFileName)
                    End If
                End If
                sFileName = Dir$()
            Loop

        Catch e As Exception
            _Status = "No se pudieron copiar los archivos, Error: " & e.Message
            _iStatus = _Status
            Return False
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Clears the read-only flag on every file under Dir, descending into subdirectories. The
    ''' attributes of the directories themselves are left unchanged.
    ''' </summary>
    Public Function ChangeAttrTree(ByVal Dir As String) As Boolean
        Dim bResult As Boolean = True
        Dim DirInfo As DirectoryInfo
        Dim thisDirInfo As DirectoryInfo
        Dim thisFiles() As FileInfo
        Dim thisFile As FileInfo
        Dim FirstLevelSubDirs() As DirectoryInfo

        Try
            thisDirInfo = New DirectoryInfo(Dir)
            thisFiles = thisDirInfo.GetFiles("*.*")

            ' Get references to all subdirectories
            FirstLevelSubDirs = thisDirInfo.GetDirectories("*.*")

            ' Change the attribute of all files
            For Each thisFile In thisFiles
                Try

                    If (thisFile.Attributes And FileAttributes.ReadOnly) <> 0 Then
                        thisFile.Attributes = thisFile.Attributes And Not FileAttributes.ReadOnly
                    End If

                Catch excep As Exception
                    ' The first file that cannot be changed stops this directory. The exception is
                    ' wrapped with the file's full path and caught by the outer handler.
                    Throw New Exception("Al cambiar atributo de archivo: " & thisFile.FullName & "; " & excep.Message)
                End Try
            Next

            'Change the attributes of each subdirectory by calling this routine
            'recursively
            For Each DirInfo In FirstLevelSubDirs
                Try
                    ' A failure inside a subdirectory is caught by that call itself, which sets
                    ' _Status and returns False. The return value is not checked here, so the walk
                    ' goes on with the next subdirectory.
                    ChangeAttrTree(DirInfo.FullName)
                Catch excep2 As Exception
                    Throw New Exception("Al acceder a : " & DirInfo.FullName & "; " & excep2.Message)
                End Try
            Next

        Catch ex As Exception
            bResult = False
            _Status = ex.Message
            _iStatus = _Status
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Same rules as SetFormatString, but with a caller-chosen pad character. Example: "7" with
    ''' iLen 3, JustLeft False and pad '0' gives "007".
    ''' </summary>
    Public Shared Function SetPadString(ByVal strVal As String, ByVal iLen As Integer, Optional ByVal JustLeft As Boolean = True, Optional ByVal sPad As Char = " "c) As String
        Dim sResult As String
        Dim i As Integer
        Dim sb As New StringBuilder

        strVal = RTrim(strVal)
        i = Len(strVal)
        If i < iLen Then
            sResult = sb.Append(sPad, iLen - i).ToString
            If JustLeft Then
                sResult = strVal & sResult
            Else
                sResult = sResult & strVal
            End If
        Else
            If i > iLen Then
                sResult = Mid(strVal, i - iLen + 1, i)
            Else
                sResult = strVal
            End If
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Splits an identifier at its first hyphen into number and check character. Example:
    ''' "12345678-9" returns "12345678" with DigVer "9". Without a hyphen, IndexOf gives -1 and
    ''' Substring throws.
    ''' </summary>
    Public Shared Function GetInfoStrRut(ByVal strRut As String, ByRef DigVer As String) As String
        Dim strNum As String = ""
        Dim i As Integer

        DigVer = ""
        i = strRut.IndexOf("-")
        strNum = strRut.Substring(0, i)
        DigVer = strRut.Substring(i + 1, 1)
        Return strNum
    End Function


    'Dado un valor de la BD, retornar el equivalente en una variable vb
    Public Shared Function GetDbVal(ByVal DbValue As Object, Optional ByVal sTipo As String = "") As Object
        Dim zDate As Date
        Dim sName, sTp As String
        Dim oRet As Object

        If sTipo Is Nothing Then sTipo = "string"
        If sTipo.Trim.Length = 0 Then sTipo = "string"

        If Not (TypeOf (DbValue) Is System.DBNull) Then
            Return DbValue
        End If

        ' For DBNull the type name is "DBNULL", which matches none of the outer cases. The result
        ' therefore comes from sTipo. Example: sTipo "double" gives 0, and an unlisted sTipo gives
        ' Nothing.
        sName = DbValue.GetType.Name.ToUpper
        Select Case sName
            Case "STRING"
                oRet = ""
            Case "INTEGER", "LONG", "DOUBLE"
                oRet = 0
            Case "DATE"
                oRet = zDate
            Case Else
                sTp = sTipo.ToUpper

                Select Case sTp
                    Case "STRING"
                        oRet = ""
                    Case "INTEGER", "LONG", "DOUBLE"
                        oRet = 0
                    Case "DATE"
                        oRet = zDate
                    Case "OBJECT"
                        oRet = Nothing
                End Select
        End Select

        Return oRet

    End Function

    ''' <summary>
    ''' Builds the qualifying prefix for object names. Example: linked "SRV", database "DB" and
    ''' schema "dbo" give "SRV.DB.dbo.". Schema "dbo" alone gives "dbo.", and all empty gives "".
    ''' </summary>
    Public Shared Function GetEsqExpr(ByVal sSchemaName As String, Optional ByVal sLinked As String = "", Optional ByVal sDatabase As String = "") As String
        Dim strSql As String = ""
        Dim sb As New System.Text.StringBuilder

        If sLinked.Trim.Length > 0 Then
            sb.Append(sLinked)
            sb.Append("." & sDatabase)
        End If

        If sb.Length > 0 Then sb.Append(".")
        If sSchemaName.Trim.Length > 0 Then sb.Append(sSchemaName & ".")
        strSql = sb.ToString()

        Return strSql
    End Function

    Public Shared Function GetLinkedName(ByVal sLnkExpr As String) As String
        Dim strLnk As String = ""
        Dim aex() As String

        ' Split always returns at least one element, so the first part is available. Example:
        ' "SRV.DB.dbo." gives "SRV".
        aex = Split(sLnkExpr, ".")
        If aex IsNot Nothing Then strLnk = aex(0)

        Return strLnk
    End Function

    Public Shared Function GetDatabaseName(ByVal sLnkExpr As String) As String
        Dim strDb As String = ""
        Dim aex() As String

        aex = Split(sLnkExpr, ".")
        ' The second part requires at least one dot in the expression. Without one, aex has a
        ' single element and indexing it with 1 throws.
        If aex IsNot Nothing Then strDb = aex(1)

        Return strDb
    End Function

    'Dado un valor de una variable vb, retornar el equivalente en una cadena Q
    Public Shared Function GetQVal(ByVal Value As Object, Optional ByVal sTipo As String = "") As String
        Dim sName As String
        Dim sResult As String

        If sTipo.Trim.Length = 0 Then
            sName = Value.GetType.Name.ToUpper
        Else
            sName = sTipo
        End If

        Select Case sName
            Case "STRING", "DATE", "DATETIME"
                sResult = "'" & Value.ToString.Replace("'", "''") & "'"
            Case Else
                sResult = Value.ToString
        End Select

        Return sResult

    End Function

    ''' <summary>
    ''' Pumps the message loop of the object passed in, by late binding, Num times. Nothing makes it
    ''' a no-op, and Num 0 counts as 1.
    ''' </summary>
    Public Shared Sub SysDoEvents(Optional ByVal oApp As Object = Nothing, Optional ByVal Num As Integer = 0)
        Dim i, iMax As Integer

        If oApp Is Nothing Then
            Exit Sub
        End If

        If Num = 0 Then Num = 1

        For i = 1 To Num
            oApp.DoEvents()
        Next i
    End Sub

    ''' <summary>
    ''' VbType takes VariantType codes. DBNull reports VarType Null and is replaced with the empty
    ''' value of the requested type. The default of 0 is VariantType.Empty, which returns the value
    ''' as is, or "" for DBNull.
    ''' </summary>
    Public Shared Function Sql2Vb(ByVal SqlValue As Object, Optional ByVal VbType As Integer = 0) As Object

        Select Case VbType
            Case VariantType.String
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = ""
                End If
                Return SqlValue
            Case VariantType.Double
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = 0.0
                End If
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Decimal Then
                    ' Decimals are turned into text with commas changed to dots because Val only
                    ' reads '.' as a decimal point. Example: 3,5 in a comma culture becomes "3.5"
                    ' and Val gives 3.5.
                    SqlValue = Replace(SqlValue, ",", ".")
                End If
                Return Val(SqlValue)
            Case VariantType.Integer, VariantType.Long
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = 0.0
                End If
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Decimal Then
                    SqlValue = Replace(SqlValue, ",", ".")
                End If
                ' CLng rounds the Val result to the nearest whole number, with halves going to the
                ' even neighbor.
                Return CLng(Val(SqlValue))
            Case VariantType.Date
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = 0
                End If
                ' A missing date and 1900-01-01 both become the Integer 0. Vb2Sql turns that 0
                ' back into "".
                If VarType(SqlValue) <> VariantType.Integer AndAlso SqlValue = DateSerial(1900, 1, 1) Then
                    SqlValue = 0
                End If
                Return SqlValue
            Case VariantType.Boolean
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = ""
                End If
                ' Only the text "S" maps to True. DBNull and any other value map to False.
                Return SqlValue = "S"
            Case VariantType.Empty
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = ""
                End If
                Return SqlValue
            Case Else
                If VarType(SqlValue) = Microsoft.VisualBasic.VariantType.Null Then
                    SqlValue = ""
                End If
                Return SqlValue
        End Select
    End Function


    Public Shared Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = 0) As String

        ' When no type is given, it is inferred from the value. Byte is treated as Integer, and
        ' Single, Currency and Decimal as Double.
        If VbType = 0 Then
            Select Case VarType(VbValue)
                Case Microsoft.VisualBasic.VariantType.Empty
                    VbType = VariantType.String
                Case Microsoft.VisualBasic.VariantType.Byte
                    VbType = VariantType.Integer
                Case Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Decimal
                    VbType = VariantType.Double
                Case Else
                    VbType = VarType(VbValue)
            End Select
        End If

        Select Case VbType
            Case VariantType.String
                ' Quotes are doubled but not added around the text, unlike GetQVal. The caller
                ' supplies the enclosing quotes.
                Return Replace(CStr(VbValue), "'", "''")
            Case VariantType.Double
                ' Commas are changed to dots so a value formatted in a comma-decimal culture still
                ' reads as a SQL number.
                Return Replace(Format(VbValue, ""), ",", ".")
            Case VariantType.Integer, VariantType.Long
                Return Format(VbValue, "")
            Case VariantType.Date
                ' The 0 that Sql2Vb gives for a missing date becomes ""; a Date value is formatted.
                If VarType(VbValue) <> VariantType.Date AndAlso VbValue = 0 Then
                    Return ""
                Else
                    Return Format(VbValue, "dd\/MM\/yyyy")
                End If
            Case VariantType.Boolean
                ' Mirrors Sql2Vb, which treats "S" as True.
                Return IIf(VbValue, "S", "N")
            Case Else
                Return VbValue
        End Select
    End Function

    'Convertir una fecha SQL a formato del cliente
    Public Shared Function Convert_Sql2TDate(ByVal sDate As String) As String
        Dim iPo1, iPo2, d, m, y As Integer
        Dim dDate As Date
        Dim sRet As String = ""

        On Error Resume Next
        sDate = Replace(sDate, "-", "/")
        iPo1 = InStr(1, sDate, "/")
        If iPo1 > 0 Then
            iPo2 = InStr(iPo1 + 1, sDate, "/")
            If iPo2 > 0 Then
                d = Val(Mid(sDate, 1, iPo1 - 1))
                m = Val(Mid(sDate, iPo1 + 1, iPo2 - iPo1 - 1))
                y = Val(Mid(sDate, iPo2 + 1))
                ' Two-digit years pivot at 50: 0–49 become 20xx and 50–99 become 19xx. Example:
                ' "05-03-24" is 5 March 2024.
                If (y >= 0) And (y < 50) Then
                    y = 2000 + y
                Else
                    If (y >= 50) And (y < 100) Then
                        y = 1900 + y
                    End If
                End If

                dDate = DateSerial(y, m, d)
                ' DateSerial rolls impossible dates over, for example 31/02/2020 becomes 2 March.
                ' Comparing the parts back rejects such input and returns "".
                If y = Year(dDate) And m = Month(dDate) And d = Day(dDate) Then
                    sRet = Format(dDate, "Short Date")
                End If
            End If
        End If

        Return sRet
    End Function

#End Region

End Class
End Namespace
