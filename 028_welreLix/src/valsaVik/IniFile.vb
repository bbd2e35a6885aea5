' Reads and writes Windows INI files through the kernel32 private-profile API, with one extra
' reader that parses the file itself. All state is shared: the current file name, the last error
' flag and the last error message belong to the class, not to an instance. The constructor, and
' any call with a non-blank sFilename, therefore switch the file for every later call. Each method
' clears ErrorFound first, catches any exception into Status and returns a fallback value rather
' than throwing. Writes go through WriteString, which then asks the API to flush its cache to
' disk.
Imports System.Text

Namespace valsaVik
    Public Class IniFile
        Private Declare Ansi Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
        Private Declare Ansi Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
        Private Declare Ansi Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Int32
        ''' <summary>
        ''' Same API entry point declared with Int32 parameters so that zero can be passed for
        ''' section, key and value. Flush uses this form, which the API treats as a request to flush
        ''' its cached copy of the file.
        ''' </summary>
        Private Declare Ansi Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As Int32, ByVal lpKeyName As Int32, ByVal lpString As Int32, ByVal lpFileName As String) As Int32

        Private Shared strFilename As String

        Public Sub New(ByVal filename As String)
            strFilename = filename
        End Sub

        ''' <summary>
        ''' Status is overwritten only on failure, so after a later successful call it still holds
        ''' the previous error text; check ErrorFound before reading it.
        ''' </summary>
        Private Shared _Status As String = ""
        Private Shared _ErrorFound As Boolean = False
        Shared ReadOnly Property Status() As String
            Get
                Return _Status
            End Get
        End Property
        Shared ReadOnly Property ErrorFound() As Boolean
            Get
                Return _ErrorFound
            End Get
        End Property

        Public Shared ReadOnly Property FileName() As String
            Get
                Return strFilename
            End Get
        End Property

        ''' <summary>
        ''' The API copies at most 255 characters plus a terminator into the 256-character buffer
        ''' and returns the count copied, and Left trims the buffer to that count. A stored "abc"
        ''' gives l = 3 and returns "abc". A count of zero keeps the caller's default.
        ''' </summary>
        Public Shared Function GetString(ByVal section As String, ByVal key As String, ByVal [default] As String, Optional ByVal sFilename As String = "") As String
            _ErrorFound = False
            Dim ret As String = [default]
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Try
                Dim l As Integer
                Dim sb As StringBuilder

                sb = New StringBuilder(256)
                l = GetPrivateProfileString(section, key, [default], sb, sb.Capacity, strFilename)
                If l > 0 Then
                    ret = Left(sb.ToString(), l)
                End If
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' Parses the file directly rather than through the API. Section and key match
        ''' case-insensitively after trimming, and the scan stops at the next section header. The
        ''' value is everything after the first '=' with no trimming, so the line "Key = a b "
        ''' returns " a b ". The file is read with the system's default ANSI code page.
        ''' </summary>
        Public Shared Function GetStringLin(ByVal section As String, ByVal key As String, ByVal [default] As String, Optional ByVal sFilename As String = "") As String
            _ErrorFound = False
            Dim ret As String = [default]
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Dim fd As System.IO.StreamReader = Nothing
            Try
                Dim l As Integer
                Dim sb As StringBuilder
                sb = New StringBuilder(256)

                Dim f As New ASCIIEncoding
                fd = New System.IO.StreamReader(strFilename, System.Text.Encoding.Default)

                Dim bAutorizarBusqueda As Boolean = False
                ' Upper-cased once here so each line only needs ToUpper on its own side of the
                ' comparison.
                section = section.Trim.ToUpper()
                Dim linea As String = fd.ReadLine()
                'Leer el archivo linea por linea ignorando las que no necesito
                While linea IsNot Nothing
                    Dim linea_get As String = String.Copy(linea).Trim()
                    'Buscar la seccion recibida por parámetro
                    If linea_get.ToUpper = "[" & section & "]" Then
                        bAutorizarBusqueda = True 'Se ha encontrado la sección buscada
                    Else
                        'Si no es la sección buscada,entonces validar que no sea otra
                        If linea_get.IndexOf("[") >= 0 Then
                            linea_get = linea_get.Replace("[", "").ToUpper()
                            linea_get = linea_get.Replace("]", "")
                            If bAutorizarBusqueda And String.Compare(linea_get, section) <> 0 Then
                                Exit While 'Se ha encontrado otra sección despúes de la buscada, detener la búsqueda 
                            End If
                        End If
                    End If
                    If bAutorizarBusqueda Then
                        ' The untrimmed line is searched, so the first '=' splits key from value;
                        ' a line without '=' or one starting with it (index 0) is skipped.
                        Dim LongClave As Integer = linea.IndexOf("=")
                        If LongClave > 0 Then
                            Dim Clave As String = linea.Substring(0, LongClave)
                            If Not Clave Is Nothing Then
                                Clave = Clave.Trim
                                If Clave.Length > 0 Then
                                    If String.Compare(Clave.Trim.ToUpper(), key.Trim.ToUpper()) = 0 Then
                                        Dim value As String = linea.Substring(LongClave + 1)
                                        ret = value
                                        Exit While
                                    End If
                                End If
                            End If
                        End If
                    End If
                    'Siguiente linea
                    linea = fd.ReadLine()
                    If linea Is Nothing Then Exit While
                End While
                fd.Close()
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            Finally
                ' This Close also covers the exception path; closing a reader that was already
                ' closed on the normal path has no further effect.
                If fd IsNot Nothing Then fd.Close()
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' GetPrivateProfileInt itself returns the default when the key is missing; ret stays 0
        ''' only when the call throws.
        ''' </summary>
        Public Shared Function GetInteger(ByVal section As String, ByVal key As String, ByVal [default] As Integer, Optional ByVal sFilename As String = "") As Integer
            _ErrorFound = False
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Dim ret As Integer = 0
            Try
                ret = GetPrivateProfileInt(section, key, [default], strFilename)
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' A missing key falls back to CInt(default), which is -1 for True and 0 for False. Any
        ''' non-zero stored number reads as True, so "1" and "-1" both give True.
        ''' </summary>
        Public Shared Function GetBoolean(ByVal section As String, ByVal key As String, ByVal [default] As Boolean, Optional ByVal sFilename As String = "") As Boolean
            _ErrorFound = False
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Dim ret As Boolean = False
            Try
                ret = GetPrivateProfileInt(section, key, CInt([default]), strFilename) <> 0
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' WriteString and the other writers are instance methods, although they only touch shared
        ''' state, so writing needs an IniFile object while reading does not.
        ''' </summary>
        Public Sub WriteString(ByVal section As String, ByVal key As String, ByVal value As String, Optional ByVal sFilename As String = "")
            _ErrorFound = False
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Try
                ' The API returns zero on failure. The parameterless Win32Exception picks up the
                ' last Win32 error, which Declare statements preserve, so that message ends up in
                ' Status.
                If WritePrivateProfileString(section, key, value, strFilename) = 0 Then
                    Throw New System.ComponentModel.Win32Exception()
                End If
                Flush()
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
        End Sub

        Public Sub WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer, Optional ByVal sFilename As String = "")
            _ErrorFound = False
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Try
                ' WriteString is called without sFilename because the shared file name was already
                ' switched above. WriteString's own flush runs first, and this second flush runs
                ' only if no error was recorded.
                WriteString(section, key, CType(value, String))
                If Not _ErrorFound Then Flush()
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
        End Sub

        Public Sub WriteBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean, Optional ByVal sFilename As String = "")
            _ErrorFound = False
            If sFilename.Trim.Length > 0 Then
                strFilename = sFilename
            End If
            Try
                ' CInt(True) is -1 in Visual Basic, so True is stored as "-1" and False as "0";
                ' GetBoolean reads both back correctly because it tests for non-zero.
                WriteString(section, key, CType(CInt(value), String))
                If Not _ErrorFound Then Flush()
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
        End Sub

        ''' <summary>
        ''' Flush resets ErrorFound when it starts, and its API return value is not inspected, so
        ''' only an exception raised by the call marks an error here.
        ''' </summary>
        Private Sub Flush()
            _ErrorFound = False
            Try
                FlushPrivateProfileString(0, 0, 0, strFilename)
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try
        End Sub

    End Class
End Namespace
