Option Compare Text

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Loads the attachment rows for this company, document type and number into the Analisis
    ''' fields. When EsErp is true, ArrAdjunto and ArrlargoC must each have at least 30 elements
    ''' (indexes 0 to 29), or a matching row throws. When EsErp is false, neither array is touched.
    ''' Slots with no matching row keep whatever values the caller passed in. Returns ReturnErr only
    ''' when no DataSet comes back; zero rows still returns ReturnOk.
    ''' </summary>
    Public Function LoadBlobsDocumento(tipodoctoB As String, CorrelativoB As Long, EsErp As Boolean, _
                                       ArrAdjunto() As Boolean, ArrlargoC() As Integer) As Char

        ' Holds only the first table of ds; the row pass reads nothing else from the result.
        Dim dt As DataTable
        ' Current row of the pass. For each row the Select Case runs first and the 31 assignments
        ' after End Select run second, both for the same row before the next row starts.
        Dim dr As DataRow
        Dim ds As DataSet

        ' One VSQL per call, opened on the instance's ConexionGL and Trans, the same pair that the
        ' methods of the Carga part pass to Open.
        Dim Vsql As New welreLix.VSQL
        Dim sReader As SqlClient.SqlDataReader
        ' Each placeholder appears once in the template, so each Replace below fills exactly one
        ' spot in the statement.
        Dim tSql As String
        Dim objsql As New System.Text.StringBuilder
        ds = New DataSet

        Vsql.Open(Documento.ConexionGL, Trans)
        ' No parameter is added after this call; the three values are written into the SQL text
        ' instead of being bound as @ parameters the way the Carga methods do.
        Vsql.ClearParameter()

        ' objsql is new here, so this leaves it empty; the single Append below then holds the
        ' whole statement.
        objsql.Remove(0, objsql.Length)
        ' The template writes the placeholder as $Tipodocto$, while the Replace below searches for
        ' $TipoDocto$. They match only because Option Compare Text makes Replace case-insensitive.
        ' Changing that option would leave the placeholder in the query text.
        tSql = "Select * from blob_documentos where empresa = '$Empresa$' and tipodocto ='$Tipodocto$' and correlativo = $Correlativo$ "


        ' Empresa is the instance's company, not a parameter, so the same document type and number
        ' read another company's rows if Empresa changes between calls.
        tSql = Replace(tSql, "$Empresa$", Vb2Sql(Documento.Empresa, VariantType.String))
        ' Type and number come from the arguments, not from Documento.TipoDocto and
        ' Documento.Correlativo as in LoadProductos, so a call can read the rows of any document
        ' of the same company.
        tSql = Replace(tSql, "$TipoDocto$", Vb2Sql(tipodoctoB, VariantType.String))
        ' The template puts no quotes around $Correlativo$, so the text Vb2Sql makes from the Long
        ' stands bare in the WHERE clause, while the two string values sit inside the quotes the
        ' template supplies.
        tSql = Replace(tSql, "$Correlativo$", Vb2Sql(CorrelativoB, VariantType.Long))
        objsql.Append(tSql)
        Vsql.tSql = objsql.ToString
        ' ds now holds whatever GetDataSet returns; the empty DataSet made earlier is replaced, so
        ' the Nothing check below tests this call's result.
        ds = Vsql.GetDataSet
        ' A missing DataSet is the only failure reported. An empty result is treated as success
        ' with nothing loaded.
        If Not IsNothing(ds) Then

        Else
            ' Nothing has been assigned yet at this point, so the instance fields and both arrays
            ' are left exactly as the caller had them.
            Return (ReturnErr)
        End If

        ' Assumes the query yields at least one table; only the first is read.
        dt = ds.Tables(0)

        ' With no rows, no field or array element is assigned, so earlier values survive.
        If dt.Rows.Count > 0 Then

            ' Rows are applied in the order the DataSet returns them. If two rows carry the same
            ' Analisis name, the later row's fname and flags overwrite the earlier one's.
            For Each dr In dt.Rows
                ' Under Option Compare Text this Select Case is case-insensitive, so "analisis1"
                ' also matches. Names outside Analisis1 to Analisis30 match no case and only get
                ' the assignments after End Select.
                Select Case Sql2Vb(dr.Item("Analisis"), VariantType.String)

                    ' Example: two rows, the first with Analisis 'Analisis3' and an 8-character
                    ' fname, the second with 'analisis5' and a 25-character fname. With EsErp, the
                    ' first sets ArrAdjunto(2), ArrlargoC(2) = 20 and save_AdjuntoCla3 to its
                    ' fname; the second sets ArrAdjunto(4), ArrlargoC(4) = 26 and
                    ' save_AdjuntoCla5. Documento.Analisis ends as 'analisis5' and Analisis1 to
                    ' Analisis30 as the second row's AnalisisE columns.
                    Case "Analisis1"

                        ' The fname and Analisis columns must exist in blob_documentos, since
                        ' Select * is the only column list the query gives.
                        Documento.Analisis1 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ' ArrAdjunto is passed ByVal, but an array is a reference type, so
                            ' this element write is seen in the caller's array; only the reference
                            ' itself could not be replaced.
                            ArrAdjunto(0) = True
                            ' Display width is the file name length plus one, with a floor of 20.
                            ' For example, 8 characters gives 20, exactly 20 characters gives 21,
                            ' and 35 gives 36. The same rule repeats for every slot below.
                            ArrlargoC(0) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            ' This copies Analisis1 here, before the assignments after End Select
                            ' reload Analisis1 from AnalisisE1. So save_AdjuntoCla1 keeps the
                            ' fname value. The same order holds for every slot, and moving these
                            ' copies below End Select would change what they store.
                            Documento.save_AdjuntoCla1 = Documento.Analisis1
                        End If

                    Case "Analisis2"

                        Documento.Analisis2 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ' Slot N lives at array index N - 1. This pairing repeats through
                            ' Analisis30 at index 29.
                            ArrAdjunto(1) = True
                            ' IIf is a function, so both branches are evaluated before it picks
                            ' one, and its Object result is converted to Integer on assignment.
                            ' fname therefore goes through Sql2Vb three times for each matched
                            ' slot.
                            ArrlargoC(1) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla2 = Documento.Analisis2
                        End If

                    Case "Analisis3"

                        Documento.Analisis3 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(2) = True
                            ArrlargoC(2) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla3 = Documento.Analisis3
                        End If

                    Case "Analisis4"

                        Documento.Analisis4 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(3) = True
                            ArrlargoC(3) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla4 = Documento.Analisis4
                        End If

                    Case "Analisis5"

                        Documento.Analisis5 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(4) = True
                            ArrlargoC(4) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla5 = Documento.Analisis5
                        End If

                    Case "Analisis6"

                        Documento.Analisis6 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(5) = True
                            ArrlargoC(5) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla6 = Documento.Analisis6
                        End If


                    ' Select Case runs only the first case equal to the name, so one row fills at
                    ' most one slot, however many rows the document has.
                    Case "Analisis7"

                        Documento.Analisis7 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(6) = True
                            ArrlargoC(6) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla7 = Documento.Analisis7
                        End If

                    Case "Analisis8"

                        Documento.Analisis8 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(7) = True
                            ArrlargoC(7) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla8 = Documento.Analisis8
                        End If

                    Case "Analisis9"

                        Documento.Analisis9 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(8) = True
                            ArrlargoC(8) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla9 = Documento.Analisis9
                        End If

                    ' Cases compare whole strings for equality, not prefixes. 'Analisis10' lands
                    ' here and never in Case Analisis1, and 'Analisis1' never reaches this case.
                    Case "Analisis10"

                        Documento.Analisis10 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(9) = True
                            ArrlargoC(9) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla10 = Documento.Analisis10
                        End If


                    Case "Analisis11"

                        Documento.Analisis11 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(10) = True
                            ArrlargoC(10) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla11 = Documento.Analisis11
                        End If

                    Case "Analisis12"

                        Documento.Analisis12 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(11) = True
                            ArrlargoC(11) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla12 = Documento.Analisis12
                        End If

                    Case "Analisis13"

                        Documento.Analisis13 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(12) = True
                            ArrlargoC(12) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla13 = Documento.Analisis13
                        End If


                    ' Option Compare Text ignores case but not spaces, so a stored name such as
                    ' 'Analisis14 ' with a trailing space equals none of these cases.
                    Case "Analisis14"

                        Documento.Analisis14 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(13) = True
                            ArrlargoC(13) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla14 = Documento.Analisis14
                        End If

                    Case "Analisis15"

                        Documento.Analisis15 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(14) = True
                            ArrlargoC(14) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla15 = Documento.Analisis15
                        End If

                    Case "Analisis16"

                        Documento.Analisis16 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(15) = True
                            ArrlargoC(15) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla16 = Documento.Analisis16
                        End If


                    Case "Analisis17"

                        Documento.Analisis17 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(16) = True
                            ArrlargoC(16) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla17 = Documento.Analisis17
                        End If

                    Case "Analisis18"

                        Documento.Analisis18 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(17) = True
                            ArrlargoC(17) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla18 = Documento.Analisis18
                        End If

                    Case "Analisis19"

                        Documento.Analisis19 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(18) = True
                            ArrlargoC(18) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla19 = Documento.Analisis19
                        End If


                    Case "Analisis20"

                        Documento.Analisis20 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(19) = True
                            ' Because the floor applies to every length below 20, lengths 0
                            ' through 19 all give 20. The width alone therefore cannot tell a
                            ' 3-character name from a 19-character one, and an empty fname also
                            ' gives 20.
                            ArrlargoC(19) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla20 = Documento.Analisis20
                        End If

                    Case "Analisis21"

                        Documento.Analisis21 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(20) = True
                            ArrlargoC(20) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla21 = Documento.Analisis21
                        End If

                    Case "Analisis22"

                        Documento.Analisis22 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(21) = True
                            ArrlargoC(21) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla22 = Documento.Analisis22
                        End If

                    Case "Analisis23"

                        Documento.Analisis23 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(22) = True
                            ArrlargoC(22) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla23 = Documento.Analisis23
                        End If

                    Case "Analisis24"

                        Documento.Analisis24 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(23) = True
                            ArrlargoC(23) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla24 = Documento.Analisis24
                        End If

                    Case "Analisis25"

                        Documento.Analisis25 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(24) = True
                            ArrlargoC(24) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla25 = Documento.Analisis25
                        End If


                    Case "Analisis26"

                        Documento.Analisis26 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(25) = True
                            ArrlargoC(25) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla26 = Documento.Analisis26
                        End If

                    Case "Analisis27"

                        Documento.Analisis27 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(26) = True
                            ArrlargoC(26) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla27 = Documento.Analisis27
                        End If

                    Case "Analisis28"

                        Documento.Analisis28 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(27) = True
                            ArrlargoC(27) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla28 = Documento.Analisis28
                        End If


                    Case "Analisis29"

                        Documento.Analisis29 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(28) = True
                            ArrlargoC(28) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla29 = Documento.Analisis29
                        End If

                    Case "Analisis30"

                        Documento.Analisis30 = Sql2Vb(dr.Item("fname"), VariantType.String)
                        If EsErp Then
                            ArrAdjunto(29) = True
                            ArrlargoC(29) = IIf(Len(Sql2Vb(dr.Item("fname"), VariantType.String)) < 20, 20, Len(Sql2Vb(dr.Item("fname"), VariantType.String)) + 1)
                            Documento.save_AdjuntoCla30 = Documento.Analisis30
                        End If

                End Select

                ' These assignments run for every row, whatever its Analisis value. With several
                ' rows, all thirty fields end up holding the last row's AnalisisE1 to AnalisisE30
                ' columns.
                Documento.Analisis = Sql2Vb(dr.Item("Analisis"), VariantType.String)
                ' Every AnalisisE column read here must exist in the result set, or the row access
                ' throws.
                Documento.Analisis1 = Sql2Vb(dr.Item("AnalisisE1"), VariantType.String)
                ' Field N always reads column AnalisisEN here, whereas the array indexes in the
                ' cases above run one lower than the slot number.
                Documento.Analisis2 = Sql2Vb(dr.Item("AnalisisE2"), VariantType.String)
                Documento.Analisis3 = Sql2Vb(dr.Item("AnalisisE3"), VariantType.String)
                Documento.Analisis4 = Sql2Vb(dr.Item("AnalisisE4"), VariantType.String)
                Documento.Analisis5 = Sql2Vb(dr.Item("AnalisisE5"), VariantType.String)
                Documento.Analisis6 = Sql2Vb(dr.Item("AnalisisE6"), VariantType.String)
                Documento.Analisis7 = Sql2Vb(dr.Item("AnalisisE7"), VariantType.String)
                Documento.Analisis8 = Sql2Vb(dr.Item("AnalisisE8"), VariantType.String)
                Documento.Analisis9 = Sql2Vb(dr.Item("AnalisisE9"), VariantType.String)
                Documento.Analisis10 = Sql2Vb(dr.Item("AnalisisE10"), VariantType.String)
                Documento.Analisis11 = Sql2Vb(dr.Item("AnalisisE11"), VariantType.String)
                Documento.Analisis12 = Sql2Vb(dr.Item("AnalisisE12"), VariantType.String)
                Documento.Analisis13 = Sql2Vb(dr.Item("AnalisisE13"), VariantType.String)
                Documento.Analisis14 = Sql2Vb(dr.Item("AnalisisE14"), VariantType.String)
                Documento.Analisis15 = Sql2Vb(dr.Item("AnalisisE15"), VariantType.String)
                Documento.Analisis16 = Sql2Vb(dr.Item("AnalisisE16"), VariantType.String)
                Documento.Analisis17 = Sql2Vb(dr.Item("AnalisisE17"), VariantType.String)
                Documento.Analisis18 = Sql2Vb(dr.Item("AnalisisE18"), VariantType.String)
                Documento.Analisis19 = Sql2Vb(dr.Item("AnalisisE19"), VariantType.String)
                Documento.Analisis20 = Sql2Vb(dr.Item("AnalisisE20"), VariantType.String)
                Documento.Analisis21 = Sql2Vb(dr.Item("AnalisisE21"), VariantType.String)
                Documento.Analisis22 = Sql2Vb(dr.Item("AnalisisE22"), VariantType.String)
                Documento.Analisis23 = Sql2Vb(dr.Item("AnalisisE23"), VariantType.String)
                Documento.Analisis24 = Sql2Vb(dr.Item("AnalisisE24"), VariantType.String)
                Documento.Analisis25 = Sql2Vb(dr.Item("AnalisisE25"), VariantType.String)
                Documento.Analisis26 = Sql2Vb(dr.Item("AnalisisE26"), VariantType.String)
                Documento.Analisis27 = Sql2Vb(dr.Item("AnalisisE27"), VariantType.String)
                Documento.Analisis28 = Sql2Vb(dr.Item("AnalisisE28"), VariantType.String)
                Documento.Analisis29 = Sql2Vb(dr.Item("AnalisisE29"), VariantType.String)
                ' After the pass, Analisis and Analisis1 to Analisis30 reflect only the last row.
                ' Each save_AdjuntoCla field written under EsErp keeps the fname of the row that
                ' named its slot, so the save fields can gather values from several different
                ' rows.
                Documento.Analisis30 = Sql2Vb(dr.Item("AnalisisE30"), VariantType.String)


            Next
        End If

        ' Reached even when no row matched any slot, so ReturnOk does not mean an attachment was
        ' found.
        Return (ReturnOk)


    End Function

End Class
