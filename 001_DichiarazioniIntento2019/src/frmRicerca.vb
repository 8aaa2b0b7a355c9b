''' <summary>
''' Shows a search list filled from one of two tables and gives back the key of the row the user
''' picks. CortruisciRicerca rebuilds the grid's columns and rows for the table named by its
''' argument. Each row gets a hidden "fulltext" cell that joins its other cells, and txtFiltro
''' matches typed text against that cell. Double-clicking a row or pressing OK stores the row's
''' first cell in RisultatoRicerca, then closes and disposes the form. Cancel leaves
''' RisultatoRicerca empty, and Load clears it along with RisultatoRicerca1 each time the form
''' loads.
''' </summary>
Public Class frmRicerca

    ''' <summary>
    ''' Holds the table name last passed to CortruisciRicerca; only that method's Select Case reads
    ''' it.
    ''' </summary>
    Private TabellaRicerca As String

    Private Sub txtFiltro_TextChanged(sender As Object, e As EventArgs) Handles txtFiltro.TextChanged

        ' Each keystroke replaces the whole filter with a Contains test on the hidden "fulltext"
        ' cell. That column exists only once CortruisciRicerca has built one of its two layouts.
        Me.rptcListaCerca.RootTable.FilterCondition = New Janus.Windows.GridEX.GridEXFilterCondition(Me.rptcListaCerca.RootTable.Columns("fulltext"), Janus.Windows.GridEX.ConditionOperator.Contains, Me.txtFiltro.Text)

    End Sub

    ''' <summary>
    ''' Only "Modelli" and "Destinatari" build anything; any other name is stored in TabellaRicerca
    ''' but leaves the grid as it was.
    ''' </summary>
    Public Sub CortruisciRicerca(ByVal cTabellaRicerca As String, Optional cParametro As String = "")

        Dim rsContatti As New ADODB.Recordset

        TabellaRicerca = cTabellaRicerca

        Select Case TabellaRicerca

            Case "Modelli"

                Me.rptcListaCerca.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
                ' Columns are cleared before they are added again, so a second call does not stack
                ' columns. The Cells(n) indexes below follow this add order.
                Me.rptcListaCerca.RootTable.Columns.Clear()

                Me.rptcListaCerca.RootTable.HeaderLines = 1
                Me.rptcListaCerca.RootTable.Columns.Add("ID")
                Me.rptcListaCerca.RootTable.Columns("ID").Visible = False
                Me.rptcListaCerca.RootTable.Columns.Add("Numero")
                Me.rptcListaCerca.RootTable.Columns.Add("Anno")
                Me.rptcListaCerca.RootTable.Columns.Add("C.F. Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("P.IVA Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("Cognome/Denominazione Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("Nome Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("fulltext")
                Me.rptcListaCerca.RootTable.Columns("fulltext").Visible = False
                Me.rptcListaCerca.ClearItems()
                Dim r As Janus.Windows.GridEX.GridEXRow

                Cursor.Current = Cursors.WaitCursor

                ' Rows are limited to the company in CodAnaAzienda, with each single quote doubled
                ' so the SQL literal stays closed. The ADO arguments 0 and 1 open a forward-only,
                ' read-only recordset, which is all this single pass needs.
                Call rsContatti.Open("SELECT * FROM [AB_MODELLO] WHERE CodiceAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 0, 1)
                Do While Not rsContatti.EOF

                    r = Me.rptcListaCerca.AddItem

                    r.BeginEdit()

                    ' A null ID becomes "0", so cell 0 always holds a string for RisultatoRicerca.
                    If Not IsDBNull(rsContatti.Fields("ID").Value) Then
                        r.Cells(0).Value = CStr(rsContatti.Fields("ID").Value)
                    Else
                        r.Cells(0).Value = "0"
                    End If
                    If Not IsDBNull(rsContatti.Fields("NUMERO").Value) Then
                        r.Cells(1).Value = rsContatti.Fields("NUMERO").Value
                    Else
                        r.Cells(1).Value = "0"
                    End If
                    If Not IsDBNull(rsContatti.Fields("ANNO").Value) Then
                        r.Cells(2).Value = rsContatti.Fields("ANNO").Value
                    Else
                        ' A null ANNO is shown as 2019 rather than left blank.
                        r.Cells(2).Value = 2019L
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTCF").Value) Then
                        r.Cells(3).Value = rsContatti.Fields("DESTCF").Value
                    Else
                        r.Cells(3).Value = ""
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTPIVA").Value) Then
                        r.Cells(4).Value = rsContatti.Fields("DESTPIVA").Value
                    Else
                        r.Cells(4).Value = ""
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTCOGNOME").Value) Then
                        r.Cells(5).Value = rsContatti.Fields("DESTCOGNOME").Value
                    Else
                        r.Cells(5).Value = ""
                    End If
                    ' The company name is appended straight after the surname with no separator. A
                    ' row normally has only one of the two, and that one then fills the column
                    ' alone.
                    If Not IsDBNull(rsContatti.Fields("DESTDENOMINAZIONE").Value) Then
                        r.Cells(5).Value = r.Cells(5).Value + rsContatti.Fields("DESTDENOMINAZIONE").Value
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTNOME").Value) Then
                        r.Cells(6).Value = rsContatti.Fields("DESTNOME").Value
                    Else
                        r.Cells(6).Value = ""
                    End If

                    ' A true DOGANA flag overrides every recipient value loaded above. It blanks
                    ' cells 3, 4 and 6 and puts a marker in cell 5.
                    If Not IsDBNull(rsContatti.Fields("DOGANA").Value) Then
                        If rsContatti.Fields("DOGANA").Value Then
                            r.Cells(3).Value = ""
                            r.Cells(4).Value = ""
                            r.Cells(5).Value = " *** DOGANA ***"
                            r.Cells(6).Value = ""
                        End If
                    End If

                    ' The search text joins cells 1 to 6, each after a space, and leaves out the
                    ' hidden ID in cell 0. For example, Numero 5 and Anno 2019 start it as " 5
                    ' 2019", so the filter can find the year but never the ID.
                    r.Cells(7).Value = ""
                    For i = 1 To 6
                        r.Cells(7).Value = r.Cells(7).Value & " " & r.Cells(i).Value
                    Next

                    r.EndEdit()

                    rsContatti.MoveNext()

                Loop

                rsContatti.Close()

                ' The first row is made current only when rows exist, because an empty result has
                ' no row 0 to select.
                If Me.rptcListaCerca.RowCount > 0 Then
                    Me.rptcListaCerca.Row = 0
                End If

                Cursor.Current = Cursors.Default
                Me.Enabled = True

            Case "Destinatari"

                Me.rptcListaCerca.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
                Me.rptcListaCerca.RootTable.Columns.Clear()

                Me.rptcListaCerca.RootTable.HeaderLines = 1
                Me.rptcListaCerca.RootTable.Columns.Add("C.F. Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("P.IVA Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("Cognome/Denominazione Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("Nome Dest.")
                Me.rptcListaCerca.RootTable.Columns.Add("fulltext")
                Me.rptcListaCerca.RootTable.Columns("fulltext").Visible = False
                Me.rptcListaCerca.ClearItems()
                Dim r As Janus.Windows.GridEX.GridEXRow

                Cursor.Current = Cursors.WaitCursor

                ' Every recipient is listed with no company filter, in DESTCF order.
                Call rsContatti.Open("SELECT * FROM [ANA_DESTINATARI] ORDER BY DESTCF", Base, 0, 1)
                Do While Not rsContatti.EOF
                    r = Me.rptcListaCerca.AddItem

                    r.BeginEdit()

                    If Not IsDBNull(rsContatti.Fields("DESTCF").Value) Then
                        r.Cells(0).Value = CStr(rsContatti.Fields("DESTCF").Value)
                    Else
                        r.Cells(0).Value = ""
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTPIVA").Value) Then
                        r.Cells(1).Value = rsContatti.Fields("DESTPIVA").Value
                    Else
                        r.Cells(1).Value = ""
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTCOGNOME").Value) Then
                        r.Cells(2).Value = rsContatti.Fields("DESTCOGNOME").Value
                    Else
                        r.Cells(2).Value = ""
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTDENOMINAZIONE").Value) Then
                        r.Cells(2).Value = r.Cells(2).Value + rsContatti.Fields("DESTDENOMINAZIONE").Value
                    End If
                    If Not IsDBNull(rsContatti.Fields("DESTNOME").Value) Then
                        r.Cells(3).Value = rsContatti.Fields("DESTNOME").Value
                    Else
                        r.Cells(3).Value = ""
                    End If

                    r.Cells(4).Value = ""
                    ' Cells 0 to 3 are joined here, so the filter also finds DESTCF in cell 0.
                    For i = 0 To 3
                        r.Cells(4).Value = r.Cells(4).Value & " " & r.Cells(i).Value
                    Next

                    r.EndEdit()

                    rsContatti.MoveNext()

                Loop

                rsContatti.Close()

                If Me.rptcListaCerca.RowCount > 0 Then
                    Me.rptcListaCerca.Row = 0
                End If

                Cursor.Current = Cursors.Default
                Me.Enabled = True

        End Select

    End Sub

    ''' <summary>
    ''' The returned cell 0 is the ID string for "Modelli" and the DESTCF for "Destinatari".
    ''' </summary>
    Private Sub rptcListaCerca_RowDoubleClick(sender As Object, e As Janus.Windows.GridEX.RowActionEventArgs) Handles rptcListaCerca.RowDoubleClick

        With Me.rptcListaCerca

            If .RowCount = 0 Then
                Exit Sub
            End If

            RisultatoRicerca = e.Row.Cells(0).Value

            ' The result is stored before Close and Dispose, so it stays readable after the form
            ' is gone.
            Me.Close()
            Me.Dispose()

        End With

    End Sub

    Private Sub frmRicerca_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clearing both results here means a value left by an earlier search is not read as this
        ' one's answer.
        RisultatoRicerca = ""
        RisultatoRicerca1 = ""
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        With rptcListaCerca

            If .RowCount = 0 Then
                Exit Sub
            End If

            Dim r As Janus.Windows.GridEX.GridEXRow

            ' If nothing is selected, reading SelectedItems(0) raises an error. That error is
            ' skipped, r stays Nothing, and the check below exits without closing the form.
            On Error Resume Next

            r = .SelectedItems(0).GetRow

            If r Is Nothing Then
                Exit Sub
            End If

            ' Same result as a double-click, taken from the selected row instead of the clicked
            ' one.
            RisultatoRicerca = r.Cells(0).Value

            Me.Close()
            Me.Dispose()

        End With

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ' An empty result marks the search as cancelled.
        RisultatoRicerca = ""

        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. When it runs, it clears the result and closes just as
    ''' Cancel does.
    ''' </summary>
    Private Sub cmdNuovo_Click(sender As Object, e As EventArgs)

        RisultatoRicerca = ""

        Me.Close()
        Me.Dispose()

    End Sub

End Class
