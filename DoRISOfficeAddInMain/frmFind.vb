''' <summary>
''' Shows a searchable, pageable list of process records from the WebService in a read-only grid and
''' hands the row the user picks back to the caller through ret. On load it restores the saved
''' window size and calls loadData, which fetches a flat string array and infers String or DateTime
''' columns from the values. loadData then fills the shared table and binds it to the grid, styling
''' columns from the configured sizes and captions. The deputy collections that loadData stores
''' become the filter combo entries. Paging past the second-to-last row reloads with a larger range,
''' and OK, double-click or Cancel close the form.
''' </summary>
Friend Class frmFind
    ''' <summary>
    ''' Filter combo text that clears the row filter; cmbFilter_SelectedIndexChanged compares the
    ''' selected text against it exactly.
    ''' </summary>
    Const showAll = "Alle anzeigen"
    ''' <summary>
    ''' Prefix put before each deputy name in the combo; the filter handler strips it again by its
    ''' length, so both must stay in step.
    ''' </summary>
    Const myRepresenting = "Für Bearbeiter "
    ''' <summary>
    ''' Row chosen by the user, read by the caller after the form closes; it stays Nothing on cancel
    ''' and is set only when exactly one row is selected.
    ''' </summary>
    Friend ret As DataGridViewRow = Nothing

    ''' <summary>
    ''' table is the typed table of this dataset; loadData adds its columns at run time, so the
    ''' dataset must exist before the first load.
    ''' </summary>
    Dim ds As DataSet1 = New DataSet1()
    Dim table As DataTable
    ''' <summary>
    ''' Both collections are copied from the WebService at the end of loadData; deputieNames is read
    ''' by 1-based index for the combo and by user-id key for name lookup.
    ''' </summary>
    Dim deputies As Collection
    Dim deputieNames As Collection

    Friend Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' table is taken from the dataset here so loadData can add columns to it and fill it.
        table = ds.table ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmFind_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The window size is stored in the registry so frmFind_Load can restore it on the next
        ' open.
        SaveSetting("MIRES Outlook AddIn", "Application", "findHeight", Me.Height)
        SaveSetting("MIRES Outlook AddIn", "Application", "findWidth", Me.Width)
        ' References are released so the dataset and collections are not kept alive by a closed
        ' form.
        deputies = Nothing
        deputieNames = Nothing
        ds = Nothing
        table = Nothing

    End Sub

    Private Sub frmFind_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.Text = header
        ' GetSetting falls back to the current designer size when nothing has been saved yet.
        Height = GetSetting("MIRES Outlook AddIn", "Application", "findHeight", Me.Height.ToString)
        Width = GetSetting("MIRES Outlook AddIn", "Application", "findWidth", Me.Width.ToString)

        ' The form is shown and disabled before the long load, and DoEvents lets it paint with the
        ' wait cursor while loadData blocks.
        Me.Show()
        Me.Enabled = False
        Try
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor


            Try
                ' The first load asks for up to 50000 records starting at index 0.
                loadData(0, 50000)
            Catch ex As Exception
                MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & vbNewLine & ex.Message, MsgBoxStyle.Information, header)
            End Try


            ' The filter entries are built only after loadData, because deputies and deputieNames
            ' are filled there; without deputies only the show-all entry exists.
            cmbFilter.Items.Add(showAll)
            If deputies IsNot Nothing Then
                For index = 1 To deputies.Count
                    cmbFilter.Items.Add(myRepresenting & deputieNames.Item(index))
                Next
            End If

        Catch ex As Exception
        End Try
        Me.Enabled = True
        Cursor.Current = Cursors.Default
        Focus()
    End Sub

    ''' <summary>
    ''' Closes the form without changing ret; it has no Handles clause, and the Cancel button is
    ''' wired to Button1_Click.
    ''' </summary>
    Private Sub cmdAbbruch_Click(sender As System.Object, e As System.EventArgs)
        Close()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs)
        Close()
    End Sub
    Private Sub loadData(startIndex As Integer, endIndex As Integer)

        Dim ws As New WebService
        Dim wfRow As String = DoRISSettings.wfRow
        Dim wfSize() As String = DoRISSettings.wfSize.Split(",")
        Dim wfCaption() As String = DoRISSettings.wfCaption.Split(",")

        Try

            ' Columns the form relies on later are appended when missing, found by
            ' case-insensitive substring search, so a name is only added when no configured name
            ' contains it.
            If wfRow.IndexOf("Rownumber", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",RowNumber"
            If wfRow.IndexOf("vustatus", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",vustatus"
            If wfRow.IndexOf("VUSERID", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",VUSERID"
            If wfRow.IndexOf("AZ", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",AZ"
            If wfRow.IndexOf("GZ1", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZ1"
            If wfRow.IndexOf("GZ2", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZ2"
            If wfRow.IndexOf("GZ3", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZ3"
            If wfRow.IndexOf("GZLFDNR", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZLFDNR"
            If wfRow.IndexOf("GZAKTE", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZAKTE"
            If wfRow.IndexOf("GZJAHR", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZJAHR"
            If wfRow.IndexOf("GUID", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GUID"
            If wfRow.IndexOf("GZJAHR", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GZJAHR"
            If wfRow.IndexOf("AKTEINH", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",AKTEINH"
            If wfRow.IndexOf("ACCESS", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",ACCESS"
            If wfRow.IndexOf("GUID", StringComparison.CurrentCultureIgnoreCase) = -1 Then wfRow &= ",GUID"
            ' The order of these names fixes both the layout of each record in the service result
            ' and the order of the table columns.
            Dim wfRows() As String = wfRow.Split(",")
            ' showCurrentProcessFiles gets user, password and root URL first and returns one flat
            ' array holding wfRows.Length values per record, record after record.
            Dim rows As String()
829:        ws.setUser(DoRISSettings.UserName)
830:        ws.setPass(DoRISSettings.DecPwd)
831:        ws.RootURL = DoRISSettings.Url
833:        rows = ws.showCurrentProcessFiles(startIndex, endIndex, wfRows, DoRISSettings.userRefId)

            ' With fewer than two values there is nothing to show, so the grid is hidden and the
            ' no-records label fills the form.
            If rows Is Nothing OrElse rows.Length < 2 Then
                dgrfind.Visible = False
                lblInfoKeineVorgaenge.Dock = DockStyle.Fill
                lblInfoKeineVorgaenge.Visible = True
            Else

                If table Is Nothing Then Return
                Dim vType As Type() = Nothing
                Try


                    ' Every column starts as String and is switched to DateTime only if the scan
                    ' below accepts all of its values.
                    ReDim vType(wfRows.Length - 1)
                    For nix = 0 To vType.Length - 1
                        vType(nix) = Type.GetType("System.String")
                    Next
                    Dim format = "dd.MM.yyyy"
                    Dim provider = System.Globalization.CultureInfo.CreateSpecificCulture("de-DE")
                    ' A column becomes DateTime when each non-empty value is exactly 10 characters
                    ' and parses as dd.MM.yyyy in German culture; any other length or parse
                    ' failure keeps it String.
                    For nix = 0 To wfRows.Length - 1
                        Dim ok = True
                        If wfRows(nix).Trim.Length > 0 Then
                            ' j walks record starts: with 3 names and 9 values it visits 0, 3 and
                            ' 6, because the step below plus Next moves it by wfRows.Length.
                            For j = startIndex To (endIndex * wfRows.Length)
                                If j <= rows.Length - 1 Then

                                    If rows(j + nix).Length <> 10 And rows(j + nix).Length <> 0 Then
                                        ok = False
                                        Exit For
                                    ElseIf rows(j + nix).Length = 10 Then
                                        Try
                                            Dim result = DateTime.ParseExact(rows(j + nix), format, provider)
                                        Catch
                                            ok = False
                                            Exit For
                                        End Try
                                    End If
                                    j += wfRows.Length - 1
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                        ' A column whose values are all empty also becomes DateTime, since nothing
                        ' set ok to False.
                        If ok Then
                            vType(nix) = Type.GetType("System.DateTime")
                        End If

                    Next

840:                For j = 0 To wfRows.Length - 1
841:                    If wfRows(j).Trim.Length > 0 Then
842:                        If Not table.Columns.Contains(wfRows(j)) Then
843:                            table.Columns.Add(wfRows(j), vType(j))
                            End If
                        End If
                    Next

                    ' Only a result of more than four values clears and refills the table; smaller
                    ' results add missing columns but leave the old rows in place.
                    If rows.Length > 4 Then
                        table.Clear()
900:                    For i = startIndex To (endIndex * wfRows.Length)
901:                        If i <= rows.Length - 1 Then
                                Dim row As DataRow
904:                            row = table.NewRow
905:                            table.Rows.Add(row)
906:                            For j = 0 To wfRows.Length - 1
                                    If wfRows(j).Trim.Length > 0 Then
                                        ' Empty DateTime values are not assigned and stay DBNull,
                                        ' while String columns always receive the text, even when
                                        ' it is empty.
                                        If vType(j) Is Type.GetType("System.String") Or rows(i + j) <> "" Then
907:                                        row(wfRows(j)) = If(vType(j) Is Type.GetType("System.DateTime"), CObj(DateTime.ParseExact(rows(i + j), format, provider)), rows(i + j))
                                        End If
                                    End If
908:
                                Next
909:
910:
911:                            Dim statii() As String = row("vustatus").ToString.Split(vbLf)
                            ' If no vustatus entry is "AK", VUSERID keeps the raw value from the
                            ' service.
                            Dim assignee As String
912:                            For h = 0 To statii.Length - 1
913:                                If statii(h) = "AK" Then
914:                                    assignee = row("VUSERID").ToString.Split(vbLf)(h)
915:                                    If ws.deputiesNames.Contains(assignee) Then
916:                                        row("VUSERID") = ws.deputiesNames.Item(assignee)
917:
                                        Else
918:                                        row("VUSERID") = "?"
                                        End If
                                        ' vustatus and VUSERID hold vbLf-separated lists in
                                        ' parallel; the first "AK" entry picks the user id, and
                                        ' the cell then shows the deputy name or "?".
                                        Exit For
                                    End If
                                Next
920:                            i += wfRows.Length - 1
                            Else
902:                            Exit For
                            End If
                        Next
                    End If

                Catch ex As Exception
                    MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & vbNewLine & ex.Message, MsgBoxStyle.Information, header)
                End Try
                ' The table is bound through BindingSource1 so the navigator and the grid share
                ' one position and the view's RowFilter.
                If BindingSource1 Is Nothing Then
                    Return
                End If
                BindingSource1.DataSource = table

                BindingNavigator1.BindingSource = BindingSource1
                dgrfind.DataSource = BindingSource1

                ' Grid columns are matched to wfRows by index, which holds because the table
                ' columns were added in wfRows order.
                For j = 0 To dgrfind.ColumnCount - 1
                    Try
                        Dim col As DataGridViewColumn = dgrfind.Columns(j)
                        ' Names of two characters or fewer are hidden, as is any column without a
                        ' configured size; for example a size of "1200" gives a width of 100.
                        If wfRows(j).Trim.Length > 2 Then

                            If wfSize.Length > j Then
                                col.Width = CDbl(wfSize(j)) / 12.0
                            Else
                                col.Visible = False
                            End If

                            If wfCaption.Length > j Then
                                col.HeaderText = wfCaption(j)
                            End If

                            col.ReadOnly = True
                        Else
                            col.Visible = False
                        End If

                    Catch ex As Exception
                        MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & vbNewLine & ex.Message, MsgBoxStyle.Information, header)
                    End Try
                Next
            End If
            ' The deputy collections are stored even when no records came back, so the filter
            ' combo can still list them.
            deputies = ws.deputies
            deputieNames = ws.deputiesNames

        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & vbNewLine & ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, header)
        End Try


    End Sub

    Private Sub BindingNavigatorMoveNextItem_Click(sender As System.Object, e As System.EventArgs) Handles BindingNavigatorMoveNextItem.Click
        ' Reaching the second-to-last row triggers a reload with three more records than the table
        ' holds, whatever the filter shows; the position is kept if it still exists, otherwise the
        ' last row is shown.
        If BindingSource1.Position = BindingSource1.Count - 2 Then
            Dim p = BindingSource1.Position

            ' The whole range is reloaded from index 0, and the table is cleared and refilled by
            ' the new result.
            loadData(0, table.Rows.Count + 3)
            If (p < BindingSource1.Count) Then
                BindingSource1.Position = p
            Else
                BindingSource1.MoveLast()
            End If

        End If
    End Sub

    Private Sub dgrfind_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgrfind.CellDoubleClick
        ' zeile wurde in der tabelle per doppelclick ausgewaehlt - ok

        If e.RowIndex >= 0 Then
            ' Header double-clicks have RowIndex -1 and are ignored.
            commit()
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        ' abbruch
        cancelAction()
    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ' ok
        commit()
    End Sub
    Private Sub cancelAction()
        ' abbruch
        ret = Nothing
        Close()
    End Sub
    ''' <summary>
    ''' With no row or several rows selected, ret keeps its previous value and the form still
    ''' closes.
    ''' </summary>
    Private Sub commit()
        ' ok
        If (dgrfind.SelectedRows.Count = 1) Then
            ret = dgrfind.SelectedRows(0)
            ' The selection is cleared after ret has taken its reference to the row.
            dgrfind.SelectedRows(0).Selected = False
        End If
        Close()

    End Sub

    Private Sub cmbFilter_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFilter.SelectedIndexChanged
        Select Case cmbFilter.Text
            Case showAll
                table.DefaultView.RowFilter = ""
            Case Else
                ' The prefix is cut off and single quotes are doubled for the filter syntax, so
                ' "Für Bearbeiter A'B" gives VUSERID='A''B'; this matches because loadData put
                ' deputy names into VUSERID.
                table.DefaultView.RowFilter = "VUSERID='" & cmbFilter.Text.Substring(myRepresenting.Length).Replace("'", "''") & "'"
        End Select
    End Sub
End Class
