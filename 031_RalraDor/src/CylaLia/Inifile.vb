Imports System.Text

Namespace CylaLia

''' <summary>
''' Reads and writes INI values through the kernel32 profile functions.
''' </summary>
Public Class IniFile

#Region "WindowsAPI"
    Private Declare Function GetPrivateProfileString Lib "kernel32" _
    Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As StringBuilder, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" _
    Alias "WritePrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    Private Declare Function GetPrivateProfileInt Lib "kernel32" _
    Alias "GetPrivateProfileIntA" _
    (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' A second import of WritePrivateProfileStringA that takes Integer arguments, so Nothing
    ''' passes null pointers for section, key and value.
    ''' </summary>
    Private Declare Function FlushPrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
    ByVal lpApplicationName As Integer, ByVal lpKeyName As Integer, ByVal lpString As Integer, ByVal lpFileName As String) As Integer

#End Region

#Region "Construccion"
    ''' <summary>
    ''' Shared, so every instance and every shared method use one file name. A constructor call or a
    ''' non-blank sFilename on any method changes it for all later calls.
    ''' </summary>
    Private Shared strFilename As String
    Sub New(ByVal filename As String)
        strFilename = filename
    End Sub
#End Region

#Region "Procesos publicos"

    Public Shared Function GetString(ByVal section As String, ByVal key As String, ByVal [default] As String, Optional ByVal sFilename As String = "") As String
        'Retorna la cadena leida en la clave y seccion pasadas
        '             section = Etiqueta de la sección en el archivo 
        '             key = Etiqueta del identificador que se buscara en la seccion
        '             default = Cadena por defecto si no existe la seccion y clave, o el valor es vacio

        Dim Rs As String = [default]
        _ErrorFound = False
        If sFilename.Trim.Length > 0 Then strFilename = sFilename
        Try
            Dim RetVal As Integer

            Dim sb As New StringBuilder(256)
            ' The buffer holds 256 characters, so longer values come back truncated. RetVal is the
            ' number of characters copied.
            RetVal = GetPrivateProfileString(section, key, [default], sb, sb.Capacity, strFilename)
            ' A missing key or an empty value gives RetVal 0, and then the default is returned.
            If RetVal > 0 Then Rs = Left(sb.ToString(), RetVal)
        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try

        Return Rs

    End Function

    Public Shared Function GetStringLin(ByVal section As String, ByVal key As String, ByVal [default] As String, Optional ByVal sFilename As String = "") As String
        'Retorna la cadena leida en la clave y seccion pasadas, leyendo el archivo linea a linea
        '             section = Etiqueta de la sección en el archivo 
        '             key = Etiqueta del identificador que se buscara en la seccion
        '             default = Cadena por defecto si no existe la seccion y clave, o el valor es vacio

        Dim Rs As String = [default]
        _ErrorFound = False
        If sFilename.Trim.Length > 0 Then strFilename = sFilename
        Try
            Dim sb As New StringBuilder(256)

            Dim byt As New System.Text.ASCIIEncoding
            Dim strPath As New IO.StreamReader(strFilename, System.Text.Encoding.Default)
            Dim bEncuentraSeccion As Boolean = False
            ' Section and key comparisons are case-insensitive and ignore surrounding spaces.
            section = section.Trim.ToUpper

            Dim RetVal As String = ""
            RetVal = strPath.ReadLine 'LEO LA PRIMER LINEA
            Do While RetVal IsNot Nothing
                Dim sTempo As String = String.Copy(RetVal).Trim
                If sTempo.ToUpper = "[" & section & "]" Then
                    bEncuentraSeccion = True
                ElseIf sTempo.IndexOf("[") = 0 Then
                    sTempo = sTempo.Replace("[", "").ToUpper
                    sTempo = sTempo.Replace("]", "")
                    ' Reading stops at the first header of a different section after the wanted
                    ' one. A repeated header with the same name keeps the search going.
                    If bEncuentraSeccion And Not String.Compare(sTempo, section) = 0 Then
                        Exit Do
                    End If
                End If
                If bEncuentraSeccion Then
                    'Busco la clave
                    Dim pos As Integer = RetVal.IndexOf("=")
                    ' pos > 0 skips lines that have no "=" and lines that start with "=".
                    If pos > 0 Then
                        sTempo = RetVal.Substring(0, pos)
                        If Not sTempo Is Nothing Then
                            sTempo = sTempo.Trim
                            'Importante realizar esta comparacion.. falla el string.substring (largo 0 caracteres)
                            If sTempo.Length > 0 Then

                                If String.Compare(sTempo.Trim.ToUpper, key.Trim.ToUpper) = 0 Then
                                    ' The value is everything after the first "=", untrimmed. For
                                    ' "Port= 80 " it returns " 80 ".
                                    Dim sTempo2 As String = RetVal.Substring(pos + 1)
                                    Rs = sTempo2
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                End If
                RetVal = strPath.ReadLine 'LEO LA SIGUIENTE LINEA
                If RetVal Is Nothing Then

                    Exit Do
                End If
            Loop
            strPath.Close()


        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try

        Return Rs

    End Function
    Public Shared Function GetInteger(ByVal section As String, ByVal key As String, ByVal [default] As Integer, Optional ByVal sFilename As String = "") As Integer
        'Retorna el entero leido en la clave y seccion pasadas
        '             section = Etiqueta de la sección en el archivo 
        '             key = Etiqueta del identificador que se buscara en la seccion
        '             default = Valor por defecto si no existe la seccion y clave

        _ErrorFound = False
        If sFilename.Trim.Length > 0 Then strFilename = sFilename

        Dim Rs As Integer = 0
        Try
            ' If the call throws, 0 is returned rather than the default, and ErrorFound is set.
            Rs = GetPrivateProfileInt(section, key, [default], strFilename)

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try

        Return Rs

    End Function


    Public Shared Function GetBoolean(ByVal section As String, ByVal key As String, ByVal [default] As Boolean, Optional ByVal sFilename As String = "") As Boolean
        'Retorna el valor booleano leido en la clave y seccion pasadas
        '             section = Etiqueta de la sección en el archivo 
        '             key = Etiqueta del identificador que se buscara en la seccion
        '             default = Valor por defecto si no existe la seccion y clave
        _ErrorFound = False
        If sFilename.Trim.Length > 0 Then strFilename = sFilename

        Dim Rs As Boolean = Nothing
        Try
            Dim RetVal As Integer

            ' The Boolean default is passed as an Integer, so True becomes -1.
            RetVal = GetPrivateProfileInt(section, key, [default], strFilename)

            ' Any non-zero number reads as True, so "1" and "-1" are both True.
            If RetVal <> 0 Then Rs = True Else Rs = False

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try

        Return Rs

    End Function

    ' escribe el valor en la seccion y clave indicadas
    Public Sub WriteString(ByVal section As String, ByVal key As String, ByVal value As String, Optional ByVal sFilename As String = "")

        _ErrorFound = False
        'Trato de escribir en un archivo nuevo?
        If sFilename.Trim.Length > 0 Then strFilename = sFilename

        Try
            If WritePrivateProfileString(section, key, value, strFilename) = 0 Then
                Throw New System.ComponentModel.Win32Exception()
            End If
            Me.Flush()

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
    End Sub

    Public Sub WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer, Optional ByVal sFilename As String = "")

        _ErrorFound = False
        'Trato de escribir en un archivo nuevo?
        If sFilename.Trim.Length > 0 Then strFilename = sFilename

        Try
            ' The file name was already applied above, so "" keeps it. The Integer becomes its
            ' decimal text.
            WriteString(section, key, value, "")
            If Not _ErrorFound Then Me.Flush()

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
    End Sub

    Public Sub WriteBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean, Optional ByVal sFilename As String = "")

        _ErrorFound = False
        'Trato de escribir en un archivo nuevo?
        If sFilename.Trim.Length > 0 Then strFilename = sFilename

        Try
            ' CInt(True) is -1, so True is written as "-1" and False as "0". Both read back
            ' correctly through GetBoolean.
            WriteString(section, key, CInt(value), "")
            If Not _ErrorFound Then Me.Flush()

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
    End Sub


#End Region

#Region "Procesos privados"
    Private Sub Flush()
        _ErrorFound = False
        Try
            ' All-null arguments ask Windows to flush its cached profile data for this file to
            ' disk.
            FlushPrivateProfileString(Nothing, Nothing, Nothing, strFilename)

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
    End Sub

#End Region

#Region "Estado"
    ''' <summary>
    ''' Shared state: every call resets it at the start, so it always reflects only the most recent
    ''' operation of any instance.
    ''' </summary>
    Private Shared _Status As String = ""
    Private Shared _ErrorFound As Boolean = False

    Public Shared ReadOnly Property Status() As String
        Get
            Return _Status
        End Get
    End Property

    ' Get the error status 
    Public Shared ReadOnly Property ErrorFound() As Boolean
        Get
            Return _ErrorFound
        End Get
    End Property
#End Region

#Region "Operaciones de archivo"

    Public Shared ReadOnly Property FileName() As String
        Get
            Return strFilename
        End Get
    End Property
#End Region

End Class
End Namespace
