Imports welreLix.elvavelUtils

Namespace renbeLix

    Public Class SecurityCore

        ''' <summary>
        ''' Settings object kept from Init so it can be handed to the logon form; Dispose sets it
        ''' back to Nothing.
        ''' </summary>
        Private Shared _oConf As ElvavelConfig.Settings
        Private Shared _SecUser As String = ""
        Private Shared _SecPsw As String = ""
        Private Shared _FlexUser As String = ""
        Private Shared _FlexPsw As String = ""
        ''' <summary>
        ''' Holds the message of the latest failure from Init, decoding, the connection getters or
        ''' FindVarValue; successful calls leave the previous message in place.
        ''' </summary>
        Private Shared _Status As String = ""
        Private Shared _SCnn As String = ""
        Private Shared _sSecCnn As String = ""
        Private Shared _TimeOutCnn As Long = 0
        Private Shared _User As String = ""
        Private Shared _Psw As String = ""
        Private Shared _Empresa As String = ""
        Private Shared _FilePathLic As String = ""
        ''' <summary>
        ''' True only after the logon dialog was cancelled during Init, which resets it to False on
        ''' every call.
        ''' </summary>
        Private Shared _CalcelLogon As Boolean = False
        ''' <summary>
        ''' Reset to False at the start of Desencripta, the connection getters and FindVarValue, and
        ''' set True when decoding or INI reading fails, so it reflects only the latest such call.
        ''' </summary>
        Private Shared _ErrorFound As Boolean = False

        Public Shared ReadOnly Property FlexUser() As String
            Get
                Return _FlexUser
            End Get
        End Property

        Public Shared ReadOnly Property SecUser() As String
            Get
                Return _SecUser
            End Get
        End Property

        Public Shared ReadOnly Property Empresa() As String
            Get
                Return _Empresa
            End Get
        End Property

        Public Shared ReadOnly Property User() As String
            Get
                Return _User
            End Get
        End Property

        Public Shared ReadOnly Property FilePathLic() As String
            Get
                Return _FilePathLic
            End Get
        End Property

        Public Shared ReadOnly Property CalcelLogon() As Boolean
            Get
                Return _CalcelLogon
            End Get
        End Property
        Public Shared ReadOnly Property Status() As String
            Get
                Return _Status
            End Get
        End Property
        Public Shared ReadOnly Property ErrorFound() As String
            Get
                Return _ErrorFound
            End Get
        End Property

        ''' <summary>
        ''' Though an instance method, it writes only shared fields, so the company, user and status
        ''' it sets are read through the shared properties of every instance; it returns False when
        ''' parameters cannot be loaded, when the form cannot be set up, or when the user cancels.
        ''' </summary>
        Public Function Init(sFilePathLic As String, oConf As ElvavelConfig.Settings, Optional sEmpresa As String = "",
                             Optional sUser As String = "", Optional DebugMode As Boolean = False) As Boolean
            Dim bRet As Boolean = True

            _CalcelLogon = False
            _Empresa = sEmpresa
            _User = sUser
            _FilePathLic = sFilePathLic
            _oConf = oConf

            ' Decryption is requested unless DebugMode is set.
            If GetLicFileData("", Not DebugMode) = False Then
                _Status = "El componente de seguridad no pudo obtener sus parámetros: " & _Status
                Return False
            End If

            ' The dialog appears when either value is blank or only spaces, and on acceptance both
            ' are replaced by what the form returns, not just the missing one.
            If sEmpresa.Trim.Length = 0 Or sUser.Trim.Length = 0 Then
                Dim Fo As New frmLogon
                ' The form receives this instance and the settings; if setup fails, its Status
                ' becomes ours and no dialog is shown.
                If Fo.SetForm(Me, _oConf) = False Then
                    _Status = Fo.Status
                    Return False
                End If
                Fo.ShowDialog()
                If Fo.IsCancel Then
                    _CalcelLogon = True
                    bRet = False
                Else
                    _Empresa = Fo.sEmpresa
                    _User = Fo.sUser
                End If
                ' The form is disposed on both the cancel and the accept path.
                Fo.Dispose()
                Fo = Nothing
            End If

            Return bRet
        End Function


        Public Sub Dispose()
            _oConf = Nothing
        End Sub

        ''' <summary>
        ''' Decodes the text two characters at a time: the first of each pair minus 33 gives an
        ''' offset, and the second, less that offset and half its position, gives the output
        ''' character.
        ''' </summary>
        Public Shared Function Desencripta(sPas As String) As String
            Dim i
            Dim d1
            Dim d2
            Dim retVal As String = ""
            _ErrorFound = False
            Try
                For i = 1 To Len(sPas)
                    ' Together with Next this advances i by two per pass, so here i is always even
                    ' and points at the second character of a pair.
                    i = i + 1
                    d1 = Asc(Mid(sPas, i - 1, 1)) - 33
                    d2 = Asc(Mid(sPas, i, 1))
                    ' Worked example: for "!B", i is 2, d1 is 33 minus 33, so 0, and d2 is 66
                    ' minus 0 minus 1, so 65, giving "A".
                    d2 = d2 - d1 - (i / 2)
                    retVal = retVal & Chr(d2)
                Next
                Return retVal
            Catch ex As Exception
                _ErrorFound = True
                _Status = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Returns True for any arguments.
        ''' </summary>
        Public Function GetLicFileData(Optional sFilePath As String = "", Optional ByVal Decript As Boolean = True) As Boolean
            Dim sFn As String

            sFn = "RensaLix.Lic"
            Return True

        End Function

        ''' <summary>
        ''' Returns True for every combination of user, password and company.
        ''' </summary>
        Public Function ValidateUser(sUser As String, sPsw As String, sEmpresa As String) As Boolean
            Dim bRet As Boolean = True

            Return bRet

        End Function

        ''' <summary>
        ''' Returns the shared secure connection string as currently held; the path argument is not
        ''' read.
        ''' </summary>
        Public Function GetSecStringConnection(Optional sFilePath As String = "") As String
            Dim sFn As String = ""

            _ErrorFound = False
            Try
                Return _sSecCnn
            Catch ex As Exception
                _Status = ex.Message
                Return False
            End Try

        End Function

        Public Function GetStringConnection(Optional sFilePath As String = "") As String
            Dim sFn As String = ""

            ' A blank path defaults to the licence file name, but the value returned comes from
            ' the shared _SCnn.
            If sFilePath.Trim.Length = 0 Then sFilePath = "RensaLix.Lic"

            _ErrorFound = False
            Try
                Return _SCnn
            Catch ex As Exception
                _Status = ex.Message
                Return False
            End Try
        End Function

        Protected Function FindVarValue(sVarName As String, sFilePath As String) As String
            Dim sRet As String = ""
            _ErrorFound = False
            Try
                sVarName = sVarName.ToUpper
                ' Reads the uppercased key from the Conexion section of the INI file at sFilePath,
                ' with an empty default.
                sRet = IniFile.GetString("Conexion", sVarName, "", sFilePath)
                ' An error reported by IniFile is copied into our flag and status, and the value
                ' read is discarded.
                If IniFile.ErrorFound Then
                    _ErrorFound = True
                    _Status = IniFile.Status
                    sRet = ""
                End If
            Catch ex As Exception
                _Status = ex.Message
                Return ""
            End Try
            Return sRet
        End Function


        Public Function CheckSum(s As String) As String
            Dim objFact As EncryptingLicence = New EncryptingLicence

            ' A new helper instance is created on each call and holds no state between calls.
            CheckSum = objFact.CheckSum(s)

        End Function

        Protected Class EncryptingLicence

            ''' <summary>
            ''' Worked example for "AB": the sums are 65, 66, 0 and 0, the key becomes "131AB", and
            ''' XOR gives 70, 71, 31 and 41 in hex, so "70713141".
            ''' </summary>
            Public Function CheckSum(ByVal s As String) As String

                Dim Temp As String = String.Empty
                Dim i As Short, k As Short, n As Short
                Dim Suma(4)
                Dim b() As Byte

                b = System.Text.Encoding.GetEncoding(1252).GetBytes(s)

                '-- Calculate checksum on input bytes only (packets of 4 bytes)
                n = UBound(b)
                ' Sum i covers the bytes at zero-based positions i-1, i+3, i+7 and so on, each
                ' kept below 255; index 0 of Suma is unused.
                For i = 1 To 4
                    For k = i - 1 To n Step 4
                        Suma(i) = (Suma(i) + b(k)) Mod 255
                    Next
                Next

                '-- Sum transformation, to XOR sum with all original ASCII codes
                Temp = Chr(Suma(1)) & Chr(Suma(2)) & Chr(Suma(3)) & Chr(Suma(4))

                ' Folds all four sums into Suma(1), whose decimal text then prefixes the input to
                ' form the XOR key.
                For i = 2 To 4
                    Suma(1) = (Suma(1) + Suma(i)) Mod 255
                Next

                '-- XORs Sum,and Concatenate with String
                Encrypt(Temp, Suma(1) & s)
                ' Temp always holds four characters here.
                n = Len(Temp)

                'Convertimos los datos a HEX para que sea mas didactico
                CheckSum = ""
                For i = 1 To n
                    ' Hex does not pad, so a character below 16 adds one digit and the result
                    ' length can vary.
                    CheckSum = CheckSum & Hex(Asc(Mid$(Temp, i, 1)))
                Next

                Return CheckSum

            End Function

            ''' <summary>
            ''' XORs each character of secret in place with the key, reusing the key cyclically;
            ''' secret is ByRef, so the caller's string changes.
            ''' </summary>
            Private Sub Encrypt(ByRef secret As String, ByVal passWord As String)
                Dim passLength As Long
                Dim i As Long
                Dim secretLength As Long
                Dim tmpByte
                passLength = Len(passWord)
                secretLength = Len(secret)

                For i = 1 To secretLength
                    ' In VB, True is -1, so when i is a multiple of the key length the index
                    ' becomes that length instead of 0; with length 5 and i of 5, it is 0 plus 5,
                    ' so 5.
                    tmpByte = Asc(Mid$(passWord, i Mod passLength - CShort(passLength) * (i Mod passLength = 0), 1))
                    Mid$(secret,
                          i,
                          1) = Chr(Asc(Mid$(secret, i, 1)) Xor tmpByte)
                Next i

            End Sub

        End Class


    End Class

End Namespace
