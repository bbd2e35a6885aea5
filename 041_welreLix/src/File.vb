Imports System.IO
Imports System.Text

''' <summary>
''' Wraps one file at TPath\TNombre: ContenidoFile holds the text last read from disk,
''' ContenidoGlobal holds lines waiting for save, and Estado must be "OPEN" before Clear, Read,
''' write or save will act.
''' </summary>
Public Class File

    ''' <summary>
    ''' Set to "OPEN" only by Open, and reset to "CLOSE" by Delete and close.
    ''' </summary>
    Public Estado As String = "CLOSE"
    Dim TTitulo As String
    Dim TPath As String
    Dim TNombre As String
    Dim ContenidoGlobal As New StringBuilder()
    Dim ContenidoFile As New StringBuilder()

    ''' <summary>
    ''' Must be called before any other method; it does not change Estado.
    ''' </summary>
    Sub init(ByVal Titulo As String, ByVal Path As String, ByVal Nombre As String)
        TTitulo = Titulo
        TPath = Path
        TNombre = Nombre
    End Sub

    ''' <summary>
    ''' Returns False when the file already exists or creation fails, and leaves Estado unchanged.
    ''' </summary>
    Function Nuevo() As Boolean

        Nuevo = False

        Try

            If System.IO.File.Exists(TPath & "\" & TNombre) Then
                Return False
            Else

                ' Close releases the stream that Create returns so the file is not left locked.
                System.IO.File.Create(TPath & "\" & TNombre).Close()

            End If

            Nuevo = True

        Catch ex As System.Exception
            Nuevo = False
        End Try


    End Function

    Function Open() As Boolean

        Open = False

        Try

            If System.IO.File.Exists(TPath & "\" & TNombre) Then
                Estado = "OPEN"
                ' The text is appended without clearing first, so a second Open adds the file's
                ' text to the buffer again.
                ContenidoFile.Append(System.IO.File.ReadAllText(TPath & "\" & TNombre))
                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Empties the file on disk and both buffers, so lines written but not saved are lost.
    ''' </summary>
    Function Clear() As Boolean

        Clear = False

        Try

            If Estado = "OPEN" Then


                System.IO.File.WriteAllText(TPath & "\" & TNombre, "")
                ContenidoGlobal.Remove(0, ContenidoGlobal.Length())
                ContenidoFile.Remove(0, ContenidoFile.Length())
                Clear = True

            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        End Try


    End Function

    Function Read() As StringBuilder

        Dim Contenido As New StringBuilder()

        Try

            If Estado = "OPEN" Then
                ' Returns the internal builder itself, so the caller's edits change the buffer,
                ' and pending writes do not appear here until save.
                Return ContenidoFile
            Else
                Return Contenido
            End If

        Catch ex As System.Exception
            Return Contenido
        End Try


    End Function

    Function write(ByVal contenido As StringBuilder) As Boolean
        write = False

        Try
            If Estado = "OPEN" Then
                ' Lines are only buffered; nothing reaches disk until save.
                ContenidoGlobal.AppendLine(contenido.ToString())
                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        End Try


    End Function

    Function write(ByVal contenido As String) As Boolean
        write = False

        Try
            If Estado = "OPEN" Then
                ContenidoGlobal.AppendLine(contenido)
                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Appends the pending lines to the file, reloads ContenidoFile from disk so it includes them,
    ''' then empties the pending buffer.
    ''' </summary>
    Function save() As Boolean
        save = False
        Try
            If Estado = "OPEN" Then

                System.IO.File.AppendAllText(TPath & "\" & TNombre, ContenidoGlobal.ToString())
                ContenidoFile.Remove(0, ContenidoFile.Length())
                ContenidoFile.Append(System.IO.File.ReadAllText(TPath & "\" & TNombre))
                ContenidoGlobal.Remove(0, ContenidoGlobal.Length())

                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Works whatever Estado is, and reports False only if clearing or File.Delete throws.
    ''' </summary>
    Function Delete() As Boolean
        Delete = False
        Try

            ContenidoGlobal.Remove(0, ContenidoGlobal.Length())
            ContenidoFile.Remove(0, ContenidoFile.Length())
            System.IO.File.Delete(TPath & "\" & TNombre)
            Estado = "CLOSE"
            Return True

        Catch ex As System.Exception
            Return False
        End Try


    End Function

    Function close() As Boolean
        close = False
        Try

            ContenidoGlobal.Remove(0, ContenidoGlobal.Length())
            ContenidoFile.Remove(0, ContenidoFile.Length())
            ' The path is cleared, so init must be called again before the object is reused.
            TTitulo = ""
            TPath = ""
            TNombre = ""
            Estado = "CLOSE"

            Return True

        Catch ex As System.Exception
            Return False
        End Try


    End Function

End Class
