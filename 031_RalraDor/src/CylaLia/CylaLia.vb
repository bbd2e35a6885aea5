' Collects shared helpers and an XML-backed tree model. CylaLia offers level-filtered logging to a
' text file, placeholder substitution in connection strings, probing and emptying of VB
' Collections, fixed-width text formatting, XML lookups and a file move; ToLog and MoveFile leave
' failure text in the shared Status. TreeManager keeps the whole tree in one Chilkat.Xml object
' whose top element is tagged Root and whose descendants carry Key and Name attributes; while that
' object's tag is blank, the next AddNode (normally the one inside Init) turns it into the root.
' Lookups hand back TreeItemManager wrappers around elements of that object, which read attributes
' and step to children and siblings. TreePersistProvider keeps a base name, a connection string
' and a separate Chilkat.Xml that SetCurrentXml fills and GetXml reads back.
Imports System.IO
Imports System.Xml
Imports System.Text

Namespace CylaLia

''' <summary>
''' Shared members only; the two status fields below are a single pair for every caller, so a later
''' call overwrites what an earlier one reported.
''' </summary>
Public Class CylaLia

    Public Enum enFrecType As Integer
        ftMinutes = 0
        ftHours = 1
        ftDays = 2
    End Enum

    Public Enum enTypePersist As Integer
        tpDataEngine = 0
        tpFileSystem = 1
    End Enum

    ''' <summary>
    ''' The numbers form an order, not just labels: ToLog writes a message only when its level is
    ''' not above the LogLevel threshold, so with LogLevel nlMedio (1) messages at nlNulo, nlBajo
    ''' (0) and nlMedio are written and nlAlto (2) is skipped.
    ''' </summary>
    Public Enum enNivelLog As Integer
        nlAlto = 2
        nlMedio = 1
        nlBajo = 0
        nlNulo = -1
    End Enum

    ''' <summary>
    ''' Shared by every caller. ToLog clears both at the start of each call and sets them on
    ''' failure; MoveFile sets only _Status.
    ''' </summary>
    Private Shared _ErrorFound As Boolean = False
    Private Shared _Status As String = ""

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

    '*************************************************
    '*  Name        :   ToLog 
    '*  Creation    :   13/01/2011 7:03:00 
    '*  Description :   Write into file a string s 
    '*************************************************

    Public Shared Function ToLog(ByVal Nivel As CylaLia.enNivelLog, _
                                 ByVal s As String, _
                                 Optional ByVal LogLevel As CylaLia.enNivelLog = CylaLia.enNivelLog.nlAlto, _
                                 Optional ByVal DspNow As Boolean = True, _
                                 Optional ByVal sFilename As String = "", _
                                 Optional ByVal path As String = "", _
                                 Optional ByVal logPath As String = "") As Boolean

        ' Every early exit below returns True: a filtered level or a blank message counts as
        ' success, and only an exception gives False.
        Dim bRet As Boolean = True

        Try

            _ErrorFound = False
            _Status = ""

            ' The name carries no extension; ".log" is appended when the full path is built.
            If sFilename.Trim.Length = 0 Then sFilename = "LogApp"

            'Utilizo el parameter enviado para comparar el nivel del msg respecto del LogLevel recvd.
            If Nivel > LogLevel Then Return bRet

            'OK si hay que mostrar el msg segun nivel
            If logPath.Trim.Length = 0 Then logPath = "C:\"

            ' A given path wins over logPath and the two end up equal. Directory and file name are
            ' joined by plain concatenation, so the directory must end with a separator:
            ' "D:\logs\" gives "D:\logs\LogApp.log", while "D:\logs" would give
            ' "D:\logsLogApp.log". With both blank the file is "C:\LogApp.log".
            If path.Trim.Length = 0 Then
                path = logPath
            Else
                logPath = path
            End If

            path = path + sFilename + ".log" 'El path ya trae el directorio completo

            ' The level filter and path building run first, but no file is opened for a blank or
            ' whitespace-only message.
            If s.Trim.Length = 0 Then Return bRet

            'Grabo el string al File
            s = IIf(DspNow, (Now & "; "), "") & s & Environment.NewLine

            ' At this point s holds the current local date and time (formatted by the current
            ' culture) and "; " when DspNow is set, the message and a line break. FileMode.Append
            ' creates the file when missing and writes at its end; FileShare.None makes a second
            ' writer opening the same file at that moment fail, which the Catch reports as False.
            Dim outstream As Stream = New FileStream(path, FileMode.Append, FileAccess.Write, FileShare.None, s.Length - 1)

            Dim info As Byte() = New [Byte](s.Length - 1) {}
            ' Encoding.ASCII turns each character outside 0–127, such as accented letters, into
            ' '?', so exactly one byte is written per character.
            info = System.Text.Encoding.ASCII.GetBytes(s)

            outstream.Write(info, 0, info.Length)
            outstream.Flush()
            outstream.Close()


        Catch ex As Exception
            ' Any exception, such as a missing folder, a locked file or an invalid path, ends here
            ' and is reported through the return value and the shared fields.
            bRet = False
            _ErrorFound = True
            _Status = ex.Message
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Fills a template by literal, case-sensitive replacement of [Server], [DataProvider],
    ''' [UserId], [Pwd], [Database] and [DataSource]; a blank template is returned unchanged.
    ''' Example: "Server=[Server];Database=[Database]" with "srv1" and "db1" gives
    ''' "Server=srv1;Database=db1".
    ''' </summary>
    Public Shared Function SetStringConnection(ByVal strStringConn As String, ByVal strServer As String, ByVal strDp As String, ByVal strDataBase As String, ByVal strUser As String, ByVal strPsw As String, Optional ByVal strDataSource As String = "") As String


        SetStringConnection = strStringConn
        ' Replacements run in this order, so a value that itself contains a later token, such as a
        ' password holding "[Database]", is rewritten by the later step. A Nothing value removes
        ' its token, since String.Replace treats a null replacement as empty.
        If Trim(strStringConn) <> "" Then
            SetStringConnection = SetStringConnection.Replace("[Server]", strServer)
            SetStringConnection = SetStringConnection.Replace("[DataProvider]", strDp)
            SetStringConnection = SetStringConnection.Replace("[UserId]", strUser)
            SetStringConnection = SetStringConnection.Replace("[Pwd]", strPsw)
            SetStringConnection = SetStringConnection.Replace("[Database]", strDataBase)
            ' [DataSource] falls back to the server name when no data source is given.
            If Trim(strDataSource) = "" Then strDataSource = strServer
            SetStringConnection = SetStringConnection.Replace("[DataSource]", strDataSource)
        End If

    End Function

    ''' <summary>
    ''' Tests for a key by reading it: Collection.Item throws for an unknown key and the Catch turns
    ''' that into False. The argument is matched as a key, not as a position.
    ''' </summary>
    Public Shared Function ExistInCollection(ByVal oColl As Collection, ByVal sIndex As String) As Boolean

        Dim bRet As Boolean = True

        Try
            If Not oColl Is Nothing Then
                Dim oMyObj As Object = oColl.Item(sIndex)
            End If
        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    Public Shared Function ClearCollection(ByRef oColl As Collection) As Boolean

        Dim bRet As Boolean = True

        If oColl Is Nothing Then Return bRet

        ' VB Collections are 1-based and shift the remaining items down after a removal, so
        ' deleting item 1 until Count reaches zero empties the collection.
        Do While oColl.Count > 0
            oColl.Remove(1)
        Loop

        Return bRet

    End Function

    Public Shared Function DecodeXml(ByVal strEncXml As String) As String

        ' Only &lt; and &gt; are decoded. &amp;, &quot; and &apos; stay as they are.
        DecodeXml = strEncXml.Replace("&lt;", "<")
        DecodeXml = DecodeXml.Replace("&gt;", ">")

    End Function

    ''' <summary>
    ''' strPath is an XPath evaluated against the whole document; the first match's InnerText, which
    ''' joins the text of all its descendants, is returned, and "" when nothing matches.
    ''' </summary>
    Public Shared Function GetInnerText(ByVal strPath As String, ByVal odoc As XmlDocument) As String

        Dim strRet As String = ""
        Dim oDocNode As XmlNode

        oDocNode = odoc.SelectSingleNode(strPath)
        If Not oDocNode Is Nothing Then
            strRet = oDocNode.InnerText
        End If

        Return strRet

    End Function

    ''' <summary>
    ''' Creates an empty element named sName under the first element matching the XPath sPathParent
    ''' and returns the appended node. The element is built in a scratch document, so a deep
    ''' ImportNode is needed to get a copy owned by oXmlDoc before AppendChild accepts it. sName
    ''' must be a legal XML name because LoadXml parses it, and the parent path must match,
    ''' otherwise AppendChild is called on Nothing and throws.
    ''' </summary>
    Public Shared Function AppendXmlChild(ByRef oXmlDoc As XmlDocument, ByVal sPathParent As String, ByVal sName As String) As XmlNode

        Dim oXmlDocNew As New XmlDocument
        Dim oXmlDocNodeNew As XmlNode
        Dim oXmlDocNode As XmlNode

        oXmlDocNew.LoadXml("<" & sName & "></" & sName & ">")
        ' On the scratch document a bare name selects its top element, which is the element just
        ' created.
        oXmlDocNodeNew = oXmlDocNew.SelectSingleNode(sName)

        oXmlDocNode = oXmlDoc.SelectSingleNode(sPathParent)
        oXmlDocNodeNew = oXmlDoc.ImportNode(oXmlDocNodeNew, True)
        oXmlDocNodeNew = oXmlDocNode.AppendChild(oXmlDocNodeNew)

        Return oXmlDocNodeNew

    End Function

    ' *************************************************
    '  Name        :   CopyValues 
    '  Creation    :   30/04/2008
    '  Description :   Copy Values Array
    '                  Considera mecanismo de copy de rows a array de strings.  
    ' *************************************************
    Public Shared Sub CopyValues(ByRef aValues() As String, _
                                 ByVal oRow As DataRow, _
                                 ByVal aFields As String(), _
                                 ByVal IsSelFields As Boolean)

        Dim m_UpperBound As Integer
        Dim i As Integer

        ' With IsSelFields the values follow aFields: {"Id","Name"} puts row("Id") in aValues(0)
        ' and row("Name") in aValues(1). Otherwise every column is copied by ordinal. aValues must
        ' already hold at least as many slots as fields or columns copied; DBNull values become ""
        ' through ToString.
        If IsSelFields Then
            m_UpperBound = aFields.GetUpperBound(0)
            For i = 0 To m_UpperBound
                aValues(i) = oRow(aFields(i)).ToString
            Next
        Else
            ' Here m_UpperBound holds the column count, so the loop stops at count minus one.
            m_UpperBound = oRow.ItemArray.Length
            For i = 0 To m_UpperBound - 1
                aValues(i) = oRow(i).ToString
            Next
        End If

    End Sub

    ''' <summary>
    ''' Makes strVal exactly iLen characters: shorter values are left-padded with zeros, longer ones
    ''' keep their rightmost iLen characters. Examples: "42" with 5 gives "00042"; "123456" with 4
    ''' starts Mid at 6 - 4 + 1 = 3 and gives "3456". Mid's length argument may run past the end; it
    ''' only takes what is there.
    ''' </summary>
    Public Shared Function SetFormatNumber(ByVal strVal As String, ByVal iLen As Integer) As String

        Dim iLenStrVal As Integer
        Dim Dif As Integer
        Dim strFmt As String = "0"

        iLenStrVal = Len(strVal)

        If iLenStrVal < iLen Then
            Dif = iLen - iLenStrVal
            SetFormatNumber = Replace(Space(Dif), " ", strFmt) & strVal
        Else
            If iLenStrVal > iLen Then
                SetFormatNumber = Mid(strVal, iLenStrVal - iLen + 1, iLenStrVal)
            Else
                SetFormatNumber = strVal
            End If
        End If

    End Function

    '*************************************************
    '*  Name        :   SetFormatDate
    '*  Creation    :   07/09/2010 7:00:00 
    '*  Description :  Format a Date to String and adjust
    '*************************************************
    Public Shared Function SetFormatDate(ByVal strDate As String) As String

        Dim d As Date
        ' Eight blanks keep the field width when strDate is not a recognisable date.
        SetFormatDate = Space(8)

        If IsDate(strDate) Then
            d = CDate(strDate)
            SetFormatDate = SetFormatNumber(CStr(Day(d)), 2) & _
                            SetFormatNumber(CStr(Month(d)), 2) & _
                            SetFormatNumber(CStr(Year(d)), 4)
        End If

    End Function


    '*************************************************
    '*  Name        :   SetFormatFlag
    '*  Creation    :   29/12/2010 7:00:00 
    '*  Description :   Set Boolean to number String
    '*************************************************

    Public Shared Function SetFormatFlag(ByVal Flag As Boolean) As String

        If Flag Then SetFormatFlag = "1" Else SetFormatFlag = "0"

    End Function

    ' *************************************************
    '  Name        :   SetFormatString 
    '  Creation    :   07/09/2010 7:00:00 
    '  Description :   Justify a string LEFT or RIGHT 
    '  Fill spaces the rest.
    ' *************************************************
    Public Shared Function SetFormatString(ByVal strVal As String, ByVal iLen As Integer, Optional ByVal bLeft As Boolean = False) As String

        Dim iLenStrVal As Integer
        Dim Dif As Integer

        Dim strFmt As String = " "

        strVal = RTrim(strVal) ' Quito espacios a la derecha
        iLenStrVal = Len(strVal)

        If iLenStrVal < iLen Then
            If bLeft Then
                SetFormatString = strVal & Space(iLen - iLenStrVal)
            Else
                SetFormatString = Space(iLen - iLenStrVal) & strVal
            End If
        Else
            If iLenStrVal > iLen Then
                SetFormatString = Mid(strVal, iLenStrVal - iLen + 1, iLenStrVal)
            Else
                SetFormatString = strVal
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the folder part, e.g. "C:\App\run.exe" gives "C:\App"; Path.GetDirectoryName returns
    ''' Nothing for a root such as "C:\".
    ''' </summary>
    Public Shared Function GetAppPath(ByVal sExecutablePath As String) As String
        GetAppPath = ""
        GetAppPath = Path.GetDirectoryName(sExecutablePath)
    End Function

    ''' <summary>
    ''' Moves the file into the folder sDestPath, keeping its name; when a file of that name is
    ''' already there nothing is moved and True is still returned.
    ''' </summary>
    Public Shared Function MoveFile(ByVal sFilePath As String, ByVal sDestPath As String) As Boolean
        ' Purpose:      Mueve un File

        Dim bRet As Boolean = True

        Dim sFileName As String

        ' Make Ready
        Dim bFileExist As Boolean 'Archivo destino ya existe

        Try

            ' sDestPath names a folder, for which File.Exists is False, so CreateDirectory runs on
            ' each call; it creates any missing parents and does nothing when the folder already
            ' exists.
            If Not File.Exists(sDestPath) Then
                Directory.CreateDirectory(sDestPath)
            End If

            sFileName = Path.GetFileName(sFilePath)

            ' Exist?
            bFileExist = File.Exists(sDestPath & "\" & sFileName)

            ' Make the transfer
            If Not bFileExist Then
                ' Directory.Move also accepts a single file, here moving it to sDestPath\name.
                Directory.Move(sFilePath, _
                               sDestPath & "\" & sFileName)
            End If

        Catch ex As Exception
            ' Only Status is set here, with a fixed text rather than the exception message.
            _Status = "No se pudo mover el archivo"
            Return False
        End Try

        Return bRet

    End Function

    '*************************************************
    '*  Name        :    SetPadString
    '*  Creation    :    07/09/2010 7:00:00 
    '*  Description :    Complete a String with padding characters (left or right)
    '*************************************************
    Public Shared Function SetPadString(ByVal strVal As String, ByVal iLen As Integer, Optional ByVal JustLeft As Boolean = True, Optional ByVal sPad As Char = " "c) As String

        Dim iLenStrVal As Integer
        Dim sBuff As New System.Text.StringBuilder
        Dim strFmt As String

        strVal = RTrim(strVal) ' Quito espacios a la derecha
        iLenStrVal = Len(strVal)

        If iLenStrVal < iLen Then

            ' StringBuilder.Append(char, count) produces the iLen minus length fill characters in
            ' one call.
            strFmt = sBuff.Append(sPad, iLen - iLenStrVal).ToString

            If JustLeft Then
                SetPadString = strVal & strFmt
            Else
                SetPadString = strFmt & strVal
            End If
        Else
            If iLenStrVal > iLen Then
                SetPadString = Mid(strVal, iLenStrVal - iLen + 1, iLenStrVal)
            Else
                SetPadString = strVal
            End If
        End If

    End Function

    '*************************************************
    '*  Name        :    GetInfoStrRut
    '*  Creation    :    08/09/2010 7:50:00 
    '*  Description :    Get RUTbD sin formateaData, and DigVer
    '*************************************************

    Public Shared Function GetInfoStrRut(ByVal strRut As String, ByRef DigVer As String) As String
        Dim i As Integer
        GetInfoStrRut = ""
        DigVer = ""
        i = strRut.IndexOf("-")
        GetInfoStrRut = strRut.Substring(0, i)
        DigVer = strRut.Substring(i + 1, 1)
    End Function

    '*************************************************
    '*  Name        :    GetDbVal
    '*  Creation    :    23/08/2010 
    '*  Description :    Get Default value pero specifica value of DataBase
    '*************************************************
    Public Shared Function GetDbVal(ByVal DbValue As Object) As Object

        Dim strTypeVal As String
        Dim dFecha As Date

        ' Only DBNull is converted; every other value, Nothing included, is returned as it is.
        If TypeOf DbValue Is System.DBNull Then

            strTypeVal = DbValue.GetType.Name.ToUpper()

            Select Case strTypeVal

                ' DbValue is DBNull here, so its type name is DBNULL: it gets the blank string.
                Case "STRING", "DBNULL"
                    GetDbVal = ""

                Case "INTEGER", "LONG", "DOUBLE"
                    GetDbVal = 0

                Case "DATE"
                    GetDbVal = dFecha

            End Select

        Else
            GetDbVal = DbValue
        End If

    End Function


    '***************************************
    ' Pausar el sistema, por una cantidad Num 
    '***************************************
    Public Shared Sub SysDoEvents(Optional ByVal oApp As Object = Nothing, _
                                  Optional ByVal Num As Integer = 0)

        ' oApp is called late-bound, so any object exposing a parameterless DoEvents works, and
        ' one without it throws a MissingMemberException at run time. Num 0 means one call, and a
        ' negative Num runs the loop zero times.
        Dim i As Integer

        'Num comparar mejor si es Cero, no considerar
        If oApp Is Nothing Then Exit Sub
        If Num = 0 Then Num = 1

        For i = 1 To Num
            oApp.DoEvents()
        Next

    End Sub

End Class

End Namespace

''' <summary>
''' Keeps the base name and connection string given to Init plus its own Chilkat.Xml, separate from
''' the one in TreeManager; SetCurrentXml fills that object from text and GetXml serialises it.
''' Errors are kept per instance, with the full exception text in Status.
''' </summary>
Public Class TreePersistProvider

    Implements ITreePersistProvider
    Implements IGetStatus

    Private _ErrorFound As Boolean
    Private _Status As String = ""
    Private poXml As New Chilkat.Xml
    Private pBase As String = ""
    Private pCnn As String = ""

    ''' <summary>
    ''' Stores sBase and sCnn for later calls and always returns True; TreeManager.Init calls it
    ''' with an empty file path for the provider it creates itself.
    ''' </summary>
    Public Overridable Function Init(Optional ByVal sBase As String = "", _
                                     Optional ByVal sCnn As String = "", _
                                     Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.Init

        Dim bRet As Boolean = True

        pBase = sBase
        pCnn = sCnn

        Return bRet

    End Function

    Public Overridable Function Load(ByVal TreeId As Long, _
                                     Optional ByVal sCnn As String = "", _
                                     Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.Load
        Dim bRet As Boolean = True
        Return bRet
    End Function

    Public Overridable Function LoadByName(ByVal sTreeName As String, _
                                  Optional ByVal sCnn As String = "", _
                                  Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.LoadByName

        Dim bRet As Boolean = True

        Return bRet

    End Function

    Public Overridable Function Save(Optional ByVal sCnn As String = "", _
                                     Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.Save

        Dim bRet As Boolean = True

        Return bRet

    End Function

    ''' <summary>
    ''' The result is LoadXml's own return value; an exception also gives False and stores
    ''' ex.ToString.
    ''' </summary>
    Public Overridable Function SetCurrentXml(ByVal sXml As String) As Boolean Implements ITreePersistProvider.SetCurrentXml

        Dim bRet As Boolean = True

        Try
            bRet = poXml.LoadXml(sXml)

        Catch ex As Exception
            bRet = False
            _ErrorFound = True
            ' ex.ToString keeps the stack trace as well, unlike CylaLia.ToLog, which stores only
            ' the message.
            _Status = ex.ToString
        End Try

        Return bRet

    End Function

    Public Function GetXml() As String Implements ITreePersistProvider.GetXml
        Dim sRet As String = ""
        sRet = poXml.GetXml
        Return sRet
    End Function

    '********************************************************************
    Private Function LoadFromDataBase(ByVal TreeId As Long) As Boolean
        Dim bRet As Boolean = True
        Return bRet
    End Function

    '********************************************************************
    Private Function LoadFromDataBase(Optional ByVal sTreeName As String = "") As Boolean
        Dim bRet As Boolean = True
        Return bRet
    End Function

    '********************************************************************
    Private Function LoadFromFile(ByVal sFilePath As String) As Boolean

        Dim bRet As Boolean = True

        Try

            bRet = poXml.LoadXmlFile(sFilePath)

        Catch ex As Exception
            bRet = False
            _ErrorFound = True
            _Status = ex.ToString
        End Try

        Return bRet

    End Function

    '********************************************************************
    Private Function SaveToFile(ByVal sFilePath As String) As Boolean

        Dim bRet As Boolean = True

        Try

            bRet = poXml.SaveXml(sFilePath)

        Catch ex As Exception
            bRet = False
            _ErrorFound = True
            _Status = ex.ToString
        End Try

        Return bRet

    End Function

#Region "IGetStatus"
    Public ReadOnly Property ErrorFound() As Boolean Implements IGetStatus.ErrorFound
        Get
            Return _ErrorFound
        End Get
    End Property

    Public ReadOnly Property Status() As String Implements IGetStatus.Status
        Get
            Return _Status
        End Get
    End Property
#End Region


End Class

''' <summary>
''' Builds and queries the single tree held in poXml: elements are placed under a parent found by
''' Key, located by attribute search and handed out as TreeItemManager wrappers.
''' </summary>
Public Class TreeManager

    Implements ITreeManager
    Implements IGetStatus

    Private _ErrorFound As Boolean = False
    Private _Status As String = ""

    ''' <summary>
    ''' Set by Init: the caller's provider, or a new TreePersistProvider when none is passed;
    ''' GetPersistProvider returns Nothing before Init has run.
    ''' </summary>
    Private poTreePersistProvider As ITreePersistProvider
    ''' <summary>
    ''' The whole tree; this object is itself the top element, tagged Root once the first AddNode
    ''' has run.
    ''' </summary>
    Private poXml As New Chilkat.Xml
    ''' <summary>
    ''' Assigned to poXml.Encoding by Init.
    ''' </summary>
    Private pEncode As String = "ISO-8859-1"

    ''' <summary>
    ''' Names the root: a blank name becomes "Root" and a blank key copies the name, so Init() alone
    ''' yields a top element with Key and Name both "Root". A caller-supplied provider is stored as
    ''' given, without calling its Init. A second Init updates the root's Key and Name in place and
    ''' leaves its children attached.
    ''' </summary>
    Public Function Init(Optional ByVal sTreeName As String = "", _
                         Optional ByVal sTreeIdKey As String = "", _
                         Optional ByVal TypePersist As RalraDor.CylaLia.CylaLia.enTypePersist = RalraDor.CylaLia.CylaLia.enTypePersist.tpDataEngine, _
                         Optional ByVal oPersistProvider As ITreePersistProvider = Nothing, _
                         Optional ByVal sCnn As String = "", _
                         Optional ByVal sBase As String = "", _
                         Optional ByVal sTypeName As String = "", _
                         Optional ByVal sXmlProperties As String = "") As Boolean Implements ITreeManager.Init

        Dim bRet As Boolean = True

        poTreePersistProvider = oPersistProvider

        If poTreePersistProvider Is Nothing Then
            poTreePersistProvider = New TreePersistProvider
            poTreePersistProvider.Init(sBase, sCnn, "")
        End If

        If sTreeName.Trim.Length = 0 Then
            sTreeName = "Root"
        End If

        If sTreeIdKey.Trim.Length = 0 Then
            sTreeIdKey = sTreeName
        End If

        poXml.Encoding = pEncode

        ' The root branch of AddNode ignores sTypeName and sXmlProperties, so the root only gets
        ' Key and Name.
        AddNode(sTreeName, sTreeIdKey, "", sTypeName, sXmlProperties, "Root")

        Return bRet

    End Function

    ''' <summary>
    ''' Adds an element with Key and Name attributes under the element whose Key is sToNodeKey, or
    ''' under the root when that key is blank or not found; a blank Key copies sName and a blank tag
    ''' becomes "Node". Keys are not checked for duplicates, so adding the same key twice gives two
    ''' elements and a lookup returns only one of them. It always returns True.
    ''' </summary>
    Public Function AddNode(ByVal sName As String, _
                            Optional ByVal Key As String = "", _
                            Optional ByVal sToNodeKey As String = "", _
                            Optional ByVal sTypeName As String = "", _
                            Optional ByVal sXmlProperties As String = "", _
                            Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.AddNode

        Dim bRet As Boolean = True
        Dim oXmlNew As New Chilkat.Xml
        Dim oDestNode As Chilkat.Xml
        Dim oFound As Chilkat.Xml

        If Key.Trim.Length = 0 Then Key = sName
        If sTagName.Trim.Length = 0 Then sTagName = "Node"
        ' A blank tag on poXml means no root exists yet, so this call becomes the root whatever
        ' tag was requested: its Key and Name go on poXml itself and nothing is appended.
        If poXml.Tag.Trim().Length = 0 Then sTagName = "Root"

        oDestNode = poXml

        If sToNodeKey.Trim.Length > 0 Then
            ' The parent is searched with the same tag as the new element, then among "Node"
            ' elements. When neither is found, the new element goes under the root.
            oFound = poXml.SearchForAttribute(Nothing, sTagName, "Key", sToNodeKey)
            If oFound Is Nothing And sTagName <> "Node" Then
                oFound = poXml.SearchForAttribute(Nothing, "Node", "Key", sToNodeKey)
            End If
            If Not oFound Is Nothing Then
                oDestNode = oFound
            End If
        End If

        ' Root case: the destination is tagged Root and its Key and Name are added or overwritten,
        ' so repeated calls update the same element instead of adding another.
        If sTagName = "Root" Then
            With oDestNode
                .Tag = sTagName
                If .HasAttribute("Key") Then
                    .UpdateAttribute("Key", Key)
                Else
                    .AddAttribute("Key", Key)
                End If
                If .HasAttribute("Name") Then
                    .UpdateAttribute("Name", sName)
                Else
                    .AddAttribute("Name", sName)
                End If
            End With
        Else
            With oXmlNew
                .Tag = sTagName
                .AddAttribute("Key", Key)
                .AddAttribute("Name", sName)
                'Manejo de Atributos
                If sXmlProperties.Trim.Length > 0 Then
                    Dim oXmlProp As New Chilkat.Xml
                    Dim oProp As Chilkat.Xml
                    Dim s As Array
                    oXmlProp.LoadXml(sXmlProperties)
                    If oXmlProp.NumChildren = 0 Then
                        s = Split(oXmlProp.Content, "=")
                        If UBound(s) > 0 Then .AddAttribute(s(0), s(1))
                    Else
                        oProp = oXmlProp.FirstChild
                        Do While Not oProp Is Nothing
                            .AddAttribute(oProp.Tag, oProp.Content)
                            oProp = oProp.NextSibling
                        Loop
                    End If
                End If
            End With
        End If

        If sTagName <> "Root" Then
            ' The new element is attached only after all its attributes are set, under oDestNode,
            ' which is poXml when no parent matched.
            oDestNode.AddChildTree(oXmlNew)
        End If

        Return bRet

    End Function

    Public Function RemoveNode(ByVal Key As String, _
                               Optional ByVal sToNodeName As String = "") As Boolean Implements ITreeManager.RemoveNode

        Dim bRet As Boolean = True
        ' Delegates with the Key attribute and OnlyIsLeaf False; the tag filter is left blank,
        ' which GetNodeByAttrValue reads as "Node".
        bRet = RemoveNodesByAttrValue("Key", Key, sToNodeName, , False)
        Return bRet

    End Function

    Public Function RemoveNodeByName(ByVal Name As String, _
                               Optional ByVal sToNodeName As String = "") As Boolean Implements ITreeManager.RemoveNodeByName

        Dim bRet As Boolean = True
        ' Same delegation as RemoveNode, matching the Name attribute instead.
        bRet = RemoveNodesByAttrValue("Name", Name, sToNodeName, , False)
        Return bRet

    End Function

    Public Function RemoveNodesByAttrValue(ByVal AttrName As String, _
                                           ByVal AttValue As String, _
                                           Optional ByVal NodeName As String = "", _
                                           Optional ByVal TagName As String = "", _
                                           Optional ByVal OnlyIsLeaf As Boolean = False) As Boolean Implements ITreeManager.RemoveNodesByAttrValue

        Dim bRet As Boolean
        Dim bResult As Boolean
        Dim oTreeItem As ITreeItemManager = Nothing


        ' The match is located through GetNodeByAttrValue, so a blank TagName means "Node"; with
        ' OnlyIsLeaf set, only an element without children satisfies the condition below.
        bResult = GetNodeByAttrValue(oTreeItem, AttrName, AttValue, TagName)
        If bResult And Not oTreeItem Is Nothing Then
            If Not OnlyIsLeaf Or (OnlyIsLeaf And oTreeItem.IsLeaf) Then
            End If
        End If
        Return bRet

    End Function


    Public Function AddItem(ByVal sItemName As String, _
                            ByVal Key As String, _
                            Optional ByVal sToNodeKey As String = "", _
                            Optional ByVal sTypeName As String = "", _
                            Optional ByVal sXmlProperties As String = "", _
                            Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.AddItem

        Dim bRet As Boolean = True
        ' Shares AddNode's placement and property rules; AddNode's result is not used and True is
        ' returned.
        AddNode(sItemName, Key, sToNodeKey, sTypeName, sXmlProperties, sTagName)
        Return bRet

    End Function

    Public Function RemoveItem(ByVal Key As String, _
                               Optional ByVal sToNodeName As String = "", _
                               Optional ByVal sTagName As String = "", _
                               Optional ByVal sElementType As String = "") As Boolean Implements ITreeManager.RemoveItem

        Dim bRet As Boolean = True
        ' Unlike RemoveNode, passes the tag filter through and sets OnlyIsLeaf, so only a
        ' childless element qualifies.
        bRet = RemoveNodesByAttrValue("Key", Key, sToNodeName, sTagName, True)
        Return bRet

    End Function

    Public Function SetItem(ByVal sXml As String, ByVal sToNodeName As String) As String Implements ITreeManager.SetItem

    End Function

    Public Function SetItem(ByVal sItemName As String, _
                            ByVal Key As String, _
                            ByVal sElementType As String, _
                            Optional ByVal sToNodeName As String = "") As String Implements ITreeManager.SetItem

    End Function

    Public Function GetItem(ByRef oNode As ITreeItemManager, _
                            ByVal Key As String, _
                            ByRef IsLeaf As Boolean) As Boolean Implements ITreeManager.GetItem

        ' IsLeaf starts False and is updated only when an object comes back in oNode.
        IsLeaf = False

        Dim bRet As Boolean = GetNodeByKey(oNode, Key)

        If Not oNode Is Nothing Then
            IsLeaf = oNode.IsLeaf
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Lists the direct children of the element with Key sKey as cCodDesc objects built from each
    ''' child's Key and Name, skipping children with a blank Key; with bGetAll False only children
    ''' that have children of their own are listed. The lookup uses tag Node, so a Root element is
    ''' searched only for key "0". Returns Nothing when nothing was collected.
    ''' </summary>
    Public Function GetItemArray(ByVal sKey As String, _
                                 Optional ByVal bGetAll As Boolean = True) As Array

        Dim oListCodDesc As New ArrayList
        Dim oCodDesc As CylaLia.cCodDesc
        Dim oChild As ITreeItemManager = Nothing
        Dim oNode As ITreeItemManager = Nothing
        Dim bRes As Boolean
        Dim aRet As Array
        Dim Key As String = ""
        Dim sName As String = ""

        bRes = GetNodeByKey(oNode, sKey)

        If bRes And Not oNode Is Nothing Then
            ' GetFirstChild hands back a wrapper even when there is no child, so the loop is
            ' entered anyway; a wrapper around Nothing yields a blank Key and is skipped.
            oNode.GetFirstChild(oChild)
            Do While Not oChild Is Nothing
                If Not oChild.IsLeaf Or bGetAll Then
                    oChild.GetPropertyValue("Key", Key)
                    oChild.GetPropertyValue("Name", sName)
                    If Key.Trim.Length > 0 Then
                        oCodDesc = New CylaLia.cCodDesc(Key, sName)
                        oListCodDesc.Add(oCodDesc)
                    End If
                End If
                ' oChild is both source and target, so the wrapper steps to its own next sibling
                ' in place. With no sibling it wraps Nothing, GetXml returns "" and the loop ends.
                oChild.GetNextSibling(oChild)
                If oChild.GetXml.Trim.Length = 0 Then Exit Do
            Loop
        End If

        If oListCodDesc.Count > 0 Then
            aRet = oListCodDesc.ToArray
        End If

        Return aRet

    End Function

    ''' <summary>
    ''' Always returns True. oNode and Key are reset first, so a wrapper passed in is replaced by a
    ''' new one; when poXml is tagged Root, the new wrapper holds poXml itself and Key receives its
    ''' Key attribute. Before the root exists, oNode stays Nothing and Key is "".
    ''' </summary>
    Public Function GetRoot(ByRef oNode As ITreeItemManager, _
                     Optional ByRef Key As String = "") As Boolean Implements ITreeManager.GetRoot

        Dim bRet As Boolean
        bRet = False

        ' Inicializo Salidas
        bRet = True
        Key = ""
        oNode = Nothing

        If Not poXml Is Nothing Then

            If poXml.Tag = "Root" Then

                If oNode Is Nothing Then
                    oNode = New TreeItemManager
                End If
                oNode.SetXmlIdNode(poXml.TreeId)
                oNode.SetXmlNode(poXml)

            End If

            If Not oNode Is Nothing Then
                oNode.GetPropertyValue("Key", Key)
            End If

        End If

        Return bRet

    End Function

    Public Function GetNodeByKey(ByRef oNode As ITreeItemManager, _
                                 ByVal Key As String, _
                                 Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.GetNodeByKey

        Dim bRet As Boolean = False
        bRet = GetNodeByAttrValue(oNode, "Key", Key, sTagName)
        Return bRet

    End Function

    Public Function GetNodeByName(ByRef oNode As ITreeItemManager, _
                                  ByVal Name As String, _
                                  Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.GetNodeByName

        Dim bRet As Boolean = False
        bRet = GetNodeByAttrValue(oNode, "Name", Name, sTagName)
        Return bRet

    End Function

    ''' <summary>
    ''' Searches poXml for an element with the given tag, "Node" when blank, whose attribute
    ''' AttrName matches AttValue. A wrapper passed in oNode is repointed rather than replaced, so
    ''' every holder of that object sees the new element; the element's TreeId is stored as the
    ''' wrapper's id.
    ''' </summary>
    Public Function GetNodeByAttrValue(ByRef oNode As ITreeItemManager, _
                                       ByVal AttrName As String, _
                                       ByVal AttValue As String, _
                                       Optional ByVal TagName As String = "") As Boolean Implements ITreeManager.GetNodeByAttrValue

        Dim poXmlNode As Chilkat.Xml
        Dim bRet As Boolean = False

        If TagName.Trim.Length = 0 Then TagName = "Node"
        ' A Key of "0" switches the search to Root-tagged elements instead of Node elements.
        If AttrName = "Key" And AttValue = "0" Then TagName = "Root"

        '**************************************************************
        ' Buscar hacia abajo solamente
        poXmlNode = poXml.SearchForAttribute(Nothing, _
                                             TagName, _
                                             AttrName, _
                                             AttValue)
        '***************************************

        If Not poXmlNode Is Nothing Then
            If oNode Is Nothing Then
                oNode = New TreeItemManager
            End If
            oNode.SetXmlIdNode(poXmlNode.TreeId)
            oNode.SetXmlNode(poXmlNode)
            bRet = True
        End If

        ' A miss returns False. A caller-supplied oNode then keeps the element it held before.
        If poXmlNode Is Nothing Then bRet = False

        Return bRet


    End Function

    Public Function GetPersistProvider() As ITreePersistProvider Implements ITreeManager.GetPersistProvider

        Dim oRet As ITreePersistProvider
        
        oRet = poTreePersistProvider

        Return oRet

    End Function

    ''' <summary>
    ''' Serialises the whole tree, root included.
    ''' </summary>
    Public Function GetXml() As String Implements ITreeManager.GetXml

        Dim sRet As String = ""
        sRet = poXml.GetXml
        Return sRet

    End Function

    ''' <summary>
    ''' Replaces the tree with the parsed text and returns LoadXml's result; GetRoot and IsRoot
    ''' recognise the top element only if its tag is Root.
    ''' </summary>
    Public Function LoadXml(ByVal sXml As String) As Boolean Implements ITreeManager.LoadXml

        Dim bRet As Boolean
        bRet = poXml.LoadXml(sXml)
        Return bRet

    End Function


    ''' <summary>
    ''' Empties poXml; the persistence provider stays set.
    ''' </summary>
    Public Function Clear() As Boolean Implements ITreeManager.Clear

        Dim bRet As Boolean = True
        poXml.Clear()
        Return bRet

    End Function

#Region "IGetStatus"
    Public ReadOnly Property ErrorFound() As Boolean Implements IGetStatus.ErrorFound
        Get
            Return _ErrorFound
        End Get
    End Property

    Public ReadOnly Property Status() As String Implements IGetStatus.Status
        Get
            Return _Status
        End Get
    End Property
#End Region


End Class

''' <summary>
''' Wraps one Chilkat.Xml element handed over by TreeManager, plus an integer id; every read and
''' navigation goes through that element, and with none set nothing throws and string results come
''' back blank.
''' </summary>
Public Class TreeItemManager
    Implements ITreeItemManager

    ''' <summary>
    ''' Last known leaf state: IsLeaf recomputes it from the element's child count when there is an
    ''' element and returns the stored value otherwise, so a SetIsLeaf value only lasts while no
    ''' element is set.
    ''' </summary>
    Private pIsLeaf As Boolean = False
    ''' <summary>
    ''' The id TreeManager takes from the element's TreeId; GetXmlIdNode returns it, and navigation
    ''' does not use it.
    ''' </summary>
    Private pCurrentSubTreeId As Integer = 0
    Private pXmlNode As Chilkat.Xml = Nothing

    Public Function AddProperties(ByVal xmlListProp As String) As Boolean Implements ITreeItemManager.AddProperties

    End Function

    Public Function AddProperty(ByVal sName As String, ByVal Value As Object) As Boolean Implements ITreeItemManager.AddProperty

    End Function

    Public Function GetXml() As String Implements ITreeItemManager.GetXml

        Dim sRet As String = ""

        If Not pXmlNode Is Nothing Then
            sRet = pXmlNode.GetXml()
        End If

        Return sRet

    End Function

    Public ReadOnly Property IsLeaf() As Boolean Implements ITreeItemManager.IsLeaf
        Get
            If Not pXmlNode Is Nothing Then
                pIsLeaf = IIf(pXmlNode.NumChildren = 0, True, False)
            End If
            Return pIsLeaf
        End Get
    End Property

    Public ReadOnly Property IsRoot() As Boolean Implements ITreeItemManager.IsRoot

        Get

            If Not pXmlNode Is Nothing Then
                ' Root status is decided by tag alone.
                If pXmlNode.Tag = "Root" Then Return True
            End If
            Return False

        End Get

    End Property

    Public Function LoadXml(ByVal sXml As String) As Boolean Implements ITreeItemManager.LoadXml

        Dim bRet As Boolean = False

        If Not pXmlNode Is Nothing Then
            ' Replaces the content of the wrapped element. Without an element nothing happens and
            ' False is returned.
            bRet = pXmlNode.LoadXml(sXml)
        End If

        Return bRet

    End Function


    Public Function RemoveProperty(ByVal sName As String, ByVal Value As Object) As Boolean Implements ITreeItemManager.RemoveProperty

    End Function

    Public Function SetParent(ByVal oParent As ITreeItemManager) As Boolean Implements ITreeItemManager.SetParent

    End Function

    Friend Function SetIsLeaf(Optional ByVal Value As Boolean = True) As Boolean Implements ITreeItemManager.SetIsLeaf
        pIsLeaf = Value
        Return True
    End Function

    Public Function GetXmlIdNode(ByRef IdNode As Integer) As Boolean Implements ITreeItemManager.GetXmlIdNode
        Dim bRet As Boolean = True
        IdNode = pCurrentSubTreeId
        Return bRet
    End Function

    ''' <summary>
    ''' Returns False when there is no element or no first child, but in the second case oChild
    ''' still ends up as an object wrapping Nothing; callers test the result or GetXml, not oChild
    ''' Is Nothing.
    ''' </summary>
    Public Function GetFirstChild(ByRef oChild As ITreeItemManager) As Boolean Implements ITreeItemManager.GetFirstChild
        Dim bRet As Boolean = False
        Dim oXmlNode As Chilkat.Xml

        If Not pXmlNode Is Nothing Then
            oXmlNode = pXmlNode.FirstChild()
            bRet = Not oXmlNode Is Nothing
            If oChild Is Nothing Then
                oChild = New TreeItemManager
            End If
            oChild.SetXmlNode(oXmlNode)
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Reads this element's next sibling before repointing oChild, so passing the wrapper itself
    ''' advances it in place. With no sibling oChild wraps Nothing and False is returned.
    ''' </summary>
    Public Function GetNextSibling(ByRef oChild As ITreeItemManager) As Boolean Implements ITreeItemManager.GetNextSibling

        Dim bRet As Boolean = True
        Dim oXmlNode As Chilkat.Xml

        If Not pXmlNode Is Nothing Then
            oXmlNode = pXmlNode.NextSibling()
            If oChild Is Nothing Then
                oChild = New TreeItemManager
            End If
            If oXmlNode Is Nothing Then bRet = False
            oChild.SetXmlNode(oXmlNode)
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Always returns True; with no element sValue stays "".
    ''' </summary>
    Public Function GetPropertyValue(ByVal sName As String, ByRef sValue As String) As Boolean Implements ITreeItemManager.GetPropertyValue
        Dim bRet As Boolean = True

        sValue = ""

        If Not pXmlNode Is Nothing Then
            ' "FilePath" is an alias that reads the Key attribute.
            If sName = "FilePath" Then sName = "Key"
            sValue = pXmlNode.GetAttrValue(sName)
        End If

        Return bRet

    End Function

    Friend Function SetXmlIdNode(ByVal IdNode As Integer) As Boolean Implements ITreeItemManager.SetXmlIdNode
        pCurrentSubTreeId = IdNode
        Return True
    End Function

    ''' <summary>
    ''' Friend setter used by TreeManager; it stores the reference it is given, and Nothing clears
    ''' it.
    ''' </summary>
    Friend Function SetXmlNode(ByVal oXml As Chilkat.Xml) As Boolean Implements ITreeItemManager.SetXmlNode
        Dim bRet As Boolean = True
        pXmlNode = oXml
        Return bRet
    End Function

End Class
