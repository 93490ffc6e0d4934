' Finds and assigns PLU numbers for rows of the TOUCH_Sell table through one SqlConnection, which
' each method opens and closes around its own command. Get_Next_Plu is the main entry point. It
' first takes the number sp_TOUCHPluFirst returns for a minimum. If there is none, it uses one
' past the value spGetLastTOUCHPlu reports. It returns -1 when the result exceeds a maximum.
' Is_Plu_Free checks a single number, Blank_Record inserts a row filled with default values, and
' Renumber_Plu moves an existing row to another number. Each method skips its work when the
' connection is already open, so calls on one instance must not overlap.
Imports System.Data.SqlClient

Public Class PLUControl

    ''' <summary>
    ''' Shared by all methods. Each method opens it, runs one command and closes it in a Finally
    ''' block, so the connection is left closed for the next call's Open-state check.
    ''' </summary>
    Private m_Connection As SqlConnection

    ''' <summary>
    ''' Only builds the connection object; nothing is opened until a method runs.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)

        m_Connection = New SqlConnection(ConnectionString)


    End Sub

    Public Function Get_Free_Plu(ByVal lFirstPlu As Int64) As Int64

        Dim lNewPlu As Int64 = -1
        ' An already open connection is treated as in use, and the method returns -1 without
        ' querying.
        If Not m_Connection.State = ConnectionState.Open Then

            Dim sQuery As String = "EXEC sp_TOUCHPluFirst @MinPlu=@MinPlu"
            Dim cmdQuery As New SqlCommand(sQuery, m_Connection)
            cmdQuery.Parameters.AddWithValue("@MinPlu", lFirstPlu)
            Try

                m_Connection.Open()

                Using reader As SqlDataReader = cmdQuery.ExecuteReader()


                    If reader.Read Then

                        ' The value is converted to Int64 implicitly. A DBNull here raises a cast
                        ' error that the Catch absorbs, so the result stays -1.
                        lNewPlu = reader(0)

                    End If

                    reader.Close()

                End Using

            Catch ex As Exception

            Finally


                ' Closing here, even after an error, keeps the next call's Open-state check from
                ' skipping its work.
                m_Connection.Close()

            End Try

        End If

        Return lNewPlu

    End Function
    ''' <summary>
    ''' Reads a single value from spGetLastTOUCHPlu, which takes no parameters. If that value is
    ''' below lFirstPlu, it is raised to lFirstPlu - 1. The result is -1 when there is no row, the
    ''' value is DBNull, an error occurs or the connection is already open.
    ''' </summary>
    Private Function Get_Last_Plu(ByVal lFirstPlu As Int64) As Int64

        Dim lLastPlu As Int64 = -1
        If Not m_Connection.State = ConnectionState.Open Then

            Dim cmdQuery As New SqlCommand("EXEC spGetLastTOUCHPlu", m_Connection)
            Try

                m_Connection.Open()

                Using reader As SqlDataReader = cmdQuery.ExecuteReader()


                    If reader.Read Then

                        If Not IsDBNull(reader(0)) Then

                            ' Same implicit Int64 conversion as in Get_Free_Plu; the DBNull test
                            ' above keeps a null from raising an error.
                            lLastPlu = reader(0)

                        End If

                    End If

                    reader.Close()

                End Using

                ' Example with lFirstPlu 100: a last PLU of 50 becomes 99, so Get_Next_Plu's +1
                ' gives 100. A last PLU of 150 stays 150 and yields 151. A -1 result is not
                ' raised, so "nothing found" is still reported as -1.
                If lLastPlu > -1 And lLastPlu < lFirstPlu Then

                    lLastPlu = lFirstPlu - 1

                End If

            Catch ex As Exception

            Finally


                m_Connection.Close()

            End Try

        End If

        Return lLastPlu


    End Function
    ''' <summary>
    ''' Picks the number for a new row. It prefers Get_Free_Plu, then falls back to Get_Last_Plu +
    ''' 1, then to 1 when both report nothing. Any candidate above lMax is turned into -1, which the
    ''' caller must treat as "no number available".
    ''' </summary>
    Public Function Get_Next_Plu(ByVal lFirstPlu As Int64, ByVal lMax As Int64) As Int64

        Dim lNextPlu As Int64 = -1

        Dim lFreePlu As Int64 = Get_Free_Plu(lFirstPlu)

        If lFreePlu = -1 Then

            ' Only reached when Get_Free_Plu returned -1, which also happens on an error or an
            ' open connection, not just when no number is found.
            Dim lLastPlu As Int64 = Get_Last_Plu(lFirstPlu)

            If lLastPlu = -1 Then

                ' This branch ignores lFirstPlu. For example, lFirstPlu 100 with nothing found by
                ' either procedure gives 1, as long as lMax is at least 1.
                lNextPlu = 1

            Else

                lNextPlu = lLastPlu + 1

            End If

        Else

            lNextPlu = lFreePlu

        End If

        ' Example: with lMax 9999, a candidate of 10000 gives -1, while 9999 is returned
        ' unchanged.
        If lNextPlu > lMax Then

            lNextPlu = -1

        End If

        Return lNextPlu

    End Function
    ''' <summary>
    ''' Inserts one TOUCH_SELL row with default values for StockSellIdx and PluNumber. A database
    ''' error reaches the caller.
    ''' </summary>
    Public Sub Blank_Record(ByVal StockSellIdx As Guid, ByVal PluNumber As Int64)

        ' With the connection already open, no row is inserted and no error is raised.
        If m_Connection.State <> ConnectionState.Open Then

            Dim cmdQuery As SqlCommand
            m_Connection.Open()

            ' The column list and the VALUES list must match in count and order. Each added column
            ' needs an entry in both lists and a matching AddWithValue call below.
            Dim sQuery As String = "INSERT INTO [dbo].[TOUCH_SELL] ([StockSellIdx], [PLU_Number], [qty2],[price2],[qty3],[price3],[qty4],[price4],[qty5],[price5],[qty6],[price6],[stock],[caseqty],[min],[max],[Stop],[mixmatch],[pshift1],[pshift2],[pshift3],[pshift4],[pshift5],[pshift6],[followon],[bonus],[kitchen],[opalert],[prnalert],[comment1],[comment2],[comment3],[location],[condiment1],[condiment2],[condiment3],[unitidx2],[unitidx3],[unitidx4],[unitidx5],[unitidx6],[lastsold],[lastrece],[lastorder],[serialmin],[serialmax],[opcomment],[question1],[question2],[question3],[comprece],[opening],[stockin],[stockout],[avgcost],[lasttake],[maxdisc],[loypoints],[compstock],[postsale],[takeout],[nonstock],[custpts],[photo],[remtext1],[remtext2],[loyex],[redonrem],[shelf_lab],[prod_lab],[sales_qty],[casecost],[saleslabel],[labelprn],[cwmgroup],[cwmplu],[nuovqty],[cuovlabel],[nweight],[lweighable],[cgroupid],[cuniqueid],[nonorder],[lghost],[nghostsell],[nghostmsel],[cmasterplu],[lmodifier],[cdefloc],[letopup],[lrecipe],[lonfly],[luncexport],[ltracking],[ndcstubs],[lrepair],[nrepmargin],[ldcmeasure],[nwsfcolour],[nwsbcolour],[lwsexclude],[lsageexcl],[nwsseq],[lusepict],[lnontax],[ltrainee],[lnoreturn],[lwsconsol],[lascondi],[lusedmm],[ctheme],[nrcpremote],[mrcpinst],[lrcpdispla],[lrcpdtrain],[nthfcolour],[lvoucher],[lvchaccnt],[lvchticket],[lvchserial],[lfreqplu],[ifrequency],[ldelivery],[ilabwareid],[lpackage],[nthbcolour],[linsurance],[nonorderu],[leodprint]) VALUES(@StockSellIdx, @PLUNumber, @qty2,@price2,@qty3,@price3,@qty4,@price4,@qty5,@price5,@qty6,@price6,@stock,@caseqty,@min,@max,@Stop,@mixmatch,@pshift1,@pshift2,@pshift3,@pshift4,@pshift5,@pshift6,@followon,@bonus,@kitchen,@opalert,@prnalert,@comment1,@comment2,@comment3,@location,@condiment1,@condiment2,@condiment3,@unitidx2,@unitidx3,@unitidx4,@unitidx5,@unitidx6,@lastsold,@lastrece,@lastorder,@serialmin,@serialmax,@opcomment,@question1,@question2,@question3,@comprece,@opening,@stockin,@stockout,@avgcost,@lasttake,@maxdisc,@loypoints,@compstock,@postsale,@takeout,@nonstock,@custpts,@photo,@remtext1,@remtext2,@loyex,@redonrem,@shelf_lab,@prod_lab,@sales_qty,@casecost,@saleslabel,@labelprn,@cwmgroup,@cwmplu,@nuovqty,@cuovlabel,@nweight,@lweighable,@cgroupid,@cuniqueid,@nonorder,@lghost,@nghostsell,@nghostmsel,@cmasterplu,@lmodifier,@cdefloc,@letopup,@lrecipe,@lonfly,@luncexport,@ltracking,@ndcstubs,@lrepair,@nrepmargin,@ldcmeasure,@nwsfcolour,@nwsbcolour,@lwsexclude,@lsageexcl,@nwsseq,@lusepict,@lnontax,@ltrainee,@lnoreturn,@lwsconsol,@lascondi,@lusedmm,@ctheme,@nrcpremote,@mrcpinst,@lrcpdispla,@lrcpdtrain,@nthfcolour,@lvoucher,@lvchaccnt,@lvchticket,@lvchserial,@lfreqplu,@ifrequency,@ldelivery,@ilabwareid,@lpackage,@nthbcolour,@linsurance,@nonorderu,@leodprint) "


            cmdQuery = New SqlCommand(sQuery, m_Connection)

            ' The Guid is passed in its string form, the same way Renumber_Plu passes it in its
            ' WHERE clause.
            cmdQuery.Parameters.AddWithValue("@StockSellIdx", StockSellIdx.ToString)
            ' The number is stored as given; Blank_Record does not check that it is free.
            cmdQuery.Parameters.AddWithValue("@PLUNumber", PluNumber)
            cmdQuery.Parameters.AddWithValue("qty2", 1)
            cmdQuery.Parameters.AddWithValue("@price2", 0)
            cmdQuery.Parameters.AddWithValue("@qty3", 1)
            cmdQuery.Parameters.AddWithValue("@price3", 0)
            cmdQuery.Parameters.AddWithValue("@qty4", 1)
            cmdQuery.Parameters.AddWithValue("price4", 0)
            cmdQuery.Parameters.AddWithValue("@qty5", 1)
            cmdQuery.Parameters.AddWithValue("@price5", 0)
            cmdQuery.Parameters.AddWithValue("@qty6", 1)
            cmdQuery.Parameters.AddWithValue("@price6", 0)
            cmdQuery.Parameters.AddWithValue("@stock", 0)
            cmdQuery.Parameters.AddWithValue("@caseqty", 1)
            cmdQuery.Parameters.AddWithValue("@min", 0)
            cmdQuery.Parameters.AddWithValue("@max", 0)
            cmdQuery.Parameters.AddWithValue("@Stop", 0)
            cmdQuery.Parameters.AddWithValue("@mixmatch", 0)
            ' Guid.Empty is the default for the shift, condiment, question and cuovlabel links.
            cmdQuery.Parameters.AddWithValue("@pshift1", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@pshift2", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@pshift3", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@pshift4", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@pshift5", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@pshift6", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@followon", "")
            cmdQuery.Parameters.AddWithValue("@bonus", 0)
            cmdQuery.Parameters.AddWithValue("@kitchen", 0)
            cmdQuery.Parameters.AddWithValue("@opalert", 0)
            cmdQuery.Parameters.AddWithValue("@prnalert", 0)
            cmdQuery.Parameters.AddWithValue("@comment1", "")
            cmdQuery.Parameters.AddWithValue("@comment2", "")
            cmdQuery.Parameters.AddWithValue("@comment3", "")
            cmdQuery.Parameters.AddWithValue("@location", "")
            cmdQuery.Parameters.AddWithValue("@condiment1", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@condiment2", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@condiment3", Guid.Empty)
            ' Every unitidx column gets Default_Guid, not Guid.Empty.
            cmdQuery.Parameters.AddWithValue("@unitidx2", Default_Guid)
            cmdQuery.Parameters.AddWithValue("@unitidx3", Default_Guid)
            cmdQuery.Parameters.AddWithValue("@unitidx4", Default_Guid)
            cmdQuery.Parameters.AddWithValue("@unitidx5", Default_Guid)
            cmdQuery.Parameters.AddWithValue("@unitidx6", Default_Guid)
            ' The last-sold, last-received, last-order and lasttake columns all get the same fixed
            ' date rather than the current time.
            cmdQuery.Parameters.AddWithValue("@lastsold", New Date(2000, 1, 1))
            cmdQuery.Parameters.AddWithValue("@lastrece", New Date(2000, 1, 1))
            cmdQuery.Parameters.AddWithValue("@lastorder", New Date(2000, 1, 1))
            cmdQuery.Parameters.AddWithValue("@serialmin", 0)
            cmdQuery.Parameters.AddWithValue("@serialmax", 0)
            cmdQuery.Parameters.AddWithValue("@opcomment", "")
            cmdQuery.Parameters.AddWithValue("@question1", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@question2", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@question3", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@comprece", False)
            cmdQuery.Parameters.AddWithValue("@opening", 0)
            cmdQuery.Parameters.AddWithValue("@stockin", 0)
            cmdQuery.Parameters.AddWithValue("@stockout", 0)
            cmdQuery.Parameters.AddWithValue("@avgcost", 0)
            cmdQuery.Parameters.AddWithValue("@lasttake", New Date(2000, 1, 1))
            cmdQuery.Parameters.AddWithValue("@maxdisc", 0)
            cmdQuery.Parameters.AddWithValue("@loypoints", 0)
            cmdQuery.Parameters.AddWithValue("@compstock", False)
            cmdQuery.Parameters.AddWithValue("@postsale", False)
            cmdQuery.Parameters.AddWithValue("@takeout", False)
            cmdQuery.Parameters.AddWithValue("@nonstock", False)
            cmdQuery.Parameters.AddWithValue("@custpts", 0)
            cmdQuery.Parameters.AddWithValue("@photo", "")
            cmdQuery.Parameters.AddWithValue("@remtext1", "")
            cmdQuery.Parameters.AddWithValue("@remtext2", "")
            cmdQuery.Parameters.AddWithValue("@loyex", False)
            cmdQuery.Parameters.AddWithValue("@redonrem", False)
            cmdQuery.Parameters.AddWithValue("@shelf_lab", False)
            cmdQuery.Parameters.AddWithValue("@prod_lab", False)
            cmdQuery.Parameters.AddWithValue("@sales_qty", 0)
            cmdQuery.Parameters.AddWithValue("@casecost", 0)
            cmdQuery.Parameters.AddWithValue("@saleslabel", "")
            cmdQuery.Parameters.AddWithValue("@labelprn", "")
            cmdQuery.Parameters.AddWithValue("@cwmgroup", "")
            cmdQuery.Parameters.AddWithValue("@cwmplu", "")
            cmdQuery.Parameters.AddWithValue("@nuovqty", 0)
            cmdQuery.Parameters.AddWithValue("@cuovlabel", Guid.Empty)
            cmdQuery.Parameters.AddWithValue("@nweight", 1)
            cmdQuery.Parameters.AddWithValue("@lweighable", False)
            cmdQuery.Parameters.AddWithValue("@cgroupid", "")
            ' cuniqueid gets a value from SQL.Create_Foxpro_Guid on each call instead of a fixed
            ' default.
            cmdQuery.Parameters.AddWithValue("@cuniqueid", SQL.Create_Foxpro_Guid)
            cmdQuery.Parameters.AddWithValue("@nonorder", 0)
            cmdQuery.Parameters.AddWithValue("@lghost", False)
            cmdQuery.Parameters.AddWithValue("@nghostsell", 0)
            cmdQuery.Parameters.AddWithValue("@nghostmsel", 0)
            cmdQuery.Parameters.AddWithValue("@cmasterplu", "")
            cmdQuery.Parameters.AddWithValue("@lmodifier", False)
            cmdQuery.Parameters.AddWithValue("@cdefloc", "")
            cmdQuery.Parameters.AddWithValue("@letopup", False)
            cmdQuery.Parameters.AddWithValue("@lrecipe", False)
            cmdQuery.Parameters.AddWithValue("@lonfly", False)
            cmdQuery.Parameters.AddWithValue("@luncexport", False)
            cmdQuery.Parameters.AddWithValue("@ltracking", False)
            cmdQuery.Parameters.AddWithValue("@ndcstubs", 0)
            cmdQuery.Parameters.AddWithValue("@lrepair", False)
            cmdQuery.Parameters.AddWithValue("@nrepmargin", 0)
            cmdQuery.Parameters.AddWithValue("@ldcmeasure", False)
            ' Colours are stored as OLE colour integers through ColorTranslator.ToOle, where black
            ' becomes 0 and white 16777215. Both colour pairs default to a black foreground on a
            ' white background.
            cmdQuery.Parameters.AddWithValue("@nwsfcolour", System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black))
            cmdQuery.Parameters.AddWithValue("@nwsbcolour", System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White))
            cmdQuery.Parameters.AddWithValue("@lwsexclude", False)
            cmdQuery.Parameters.AddWithValue("@lsageexcl", False)
            cmdQuery.Parameters.AddWithValue("@nwsseq", 0)
            cmdQuery.Parameters.AddWithValue("@lusepict", False)
            cmdQuery.Parameters.AddWithValue("@lnontax", False)
            cmdQuery.Parameters.AddWithValue("@ltrainee", False)
            cmdQuery.Parameters.AddWithValue("@lnoreturn", False)
            cmdQuery.Parameters.AddWithValue("@lwsconsol", False)
            cmdQuery.Parameters.AddWithValue("@lascondi", False)
            cmdQuery.Parameters.AddWithValue("@lusedmm", False)
            cmdQuery.Parameters.AddWithValue("@ctheme", "")
            cmdQuery.Parameters.AddWithValue("@nrcpremote", 0)
            cmdQuery.Parameters.AddWithValue("@mrcpinst", 0)
            cmdQuery.Parameters.AddWithValue("@lrcpdispla", False)
            cmdQuery.Parameters.AddWithValue("@lrcpdtrain", False)
            cmdQuery.Parameters.AddWithValue("@nthfcolour", System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black))
            cmdQuery.Parameters.AddWithValue("@lvoucher", False)
            cmdQuery.Parameters.AddWithValue("@lvchaccnt", False)
            cmdQuery.Parameters.AddWithValue("@lvchticket", False)
            cmdQuery.Parameters.AddWithValue("@lvchserial", False)
            cmdQuery.Parameters.AddWithValue("@lfreqplu", False)
            cmdQuery.Parameters.AddWithValue("@ifrequency", 1)
            cmdQuery.Parameters.AddWithValue("@ldelivery", False)
            cmdQuery.Parameters.AddWithValue("@ilabwareid", 0)
            cmdQuery.Parameters.AddWithValue("@lpackage", False)
            cmdQuery.Parameters.AddWithValue("@nthbcolour", System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White))
            cmdQuery.Parameters.AddWithValue("@linsurance", False)
            cmdQuery.Parameters.AddWithValue("@nonorderu", 0)
            cmdQuery.Parameters.AddWithValue("@leodprint", False)

            ' The connection is closed whether or not this call succeeds; an error still reaches
            ' the caller.
            Try
                cmdQuery.ExecuteNonQuery()
            Finally
                m_Connection.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the query for lPlu returns no row, or the first column of the first
    ''' row is DBNull. It returns False when a row exists, on any error, or when the connection is
    ''' already open. A False result therefore does not always mean the number is taken.
    ''' </summary>
    Public Function Is_Plu_Free(ByVal lPlu As Int64) As Boolean

        Is_Plu_Free = False

        If Not m_Connection.State = ConnectionState.Open Then

            Dim sQuery As String = "SELECT * FROM TOUCH_Sell WHERE PLU_Number=@PLUNumber"
            Dim cmdQuery As New SqlCommand(sQuery, m_Connection)
            cmdQuery.Parameters.AddWithValue("@PLUNumber", lPlu)
            Try

                m_Connection.Open()
                ' Set only after Open succeeds, so a failed open reaches the Catch and leaves the
                ' result False.
                Is_Plu_Free = True

                Using reader As SqlDataReader = cmdQuery.ExecuteReader()


                    If reader.Read Then

                        If Not IsDBNull(reader(0)) Then

                            Is_Plu_Free = False

                        End If

                    End If

                    reader.Close()

                End Using

            Catch ex As Exception

                ' Errors are reported as "not free" rather than raised.
                Is_Plu_Free = False

            Finally


                m_Connection.Close()

            End Try

        End If

    End Function
    ''' <summary>
    ''' Sets PLU_Number on the row matching StockSellIdx. Any error reaches the caller.
    ''' </summary>
    Public Sub Renumber_Plu(ByVal StockSellIdx As Guid, ByVal lPlu As Int64)

        ' With the connection already open, no update is made and no error is raised.
        If Not m_Connection.State = ConnectionState.Open Then

            ' An update that matches no row changes nothing and raises no error. The new number is
            ' not checked against existing rows here.
            Dim cmdQuery As New SqlCommand("UPDATE TOUCH_Sell SET PLU_Number=@PLUNumber WHERE StockSellIdx=@StockSellIdx", m_Connection)
            cmdQuery.Parameters.AddWithValue("@PLUNumber", lPlu)
            cmdQuery.Parameters.AddWithValue("@StockSellIdx", StockSellIdx.ToString)
            Try

                m_Connection.Open()

                cmdQuery.ExecuteNonQuery()

            Catch ex As Exception

                ' Rethrows the original exception unchanged, after the Finally block has closed
                ' the connection.
                Throw

            Finally

                m_Connection.Close()

            End Try

        End If

    End Sub

End Class
