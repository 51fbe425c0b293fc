' Search dialog that turns user input into a filter condition in the shared uFind string and then
' opens the result form. The code option splits a dotted code into part, shifr, nomer and n_tab
' comparisons, and the name option builds LIKE patterns from two text fragments. Every path that
' reaches the end assigns uFind before frmBBFin is created, then hides frmBB.
Option Strict Off
Option Explicit On
Public Class frmFind
 
    Private Sub BtnEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEsc.Click
        Me.Close()
    End Sub

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 0 selects the AND combination, so a fresh dialog starts in that mode.
        usl.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' One handler serves both radio buttons and enables only the inputs of the chosen search mode.
    ''' </summary>
    Private Sub rbShifr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNaim.CheckedChanged, rbShifr.CheckedChanged
        
        If rbShifr.Checked = True Then
            tShifr.Enabled = True
            tNaim1.Enabled = False
            tNaim2.Enabled = False
            usl.Enabled = False
        Else
            tShifr.Enabled = False
            tNaim1.Enabled = True
            tNaim2.Enabled = True
            usl.Enabled = True
        End If
       
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim pr As Short
        Dim np As Short
        Dim nn As Short
        Dim nt As Short

        If rbShifr.Checked = True Then
            If tShifr.Text = "" Then
                Exit Sub
            Else
                ' The code needs at least four characters with a dot second, e.g. "3.07". Or
                ' evaluates both sides, but Mid on short text just returns an empty string.
                If Len(tShifr.Text) < 4 Or Mid(tShifr.Text, 2, 1) <> "." Then
                    MessageBox.Show("Уточните шифр поиска!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                Try
                    pr = CByte(Mid(tShifr.Text, 1, 1))
                Catch
                    pr = 0
                End Try
                uFind = "part=" & pr

                Try
                    ' "3.07" gives part=3 and shifr=7. A digit pair that cannot be parsed becomes
                    ' 0 here, while nomer and n_tab below fall back to -1.
                    np = CByte(Mid(tShifr.Text, 3, 2))
                Catch
                    np = 0
                End Try
                uFind = uFind & " and shifr=" & np

                ' "3.0712" adds nomer=12, and n_tab needs nine characters, so "3.0712045" adds
                ' n_tab=45.
                If Len(tShifr.Text) > 5 Then
                    Try
                        nn = CByte(Mid(tShifr.Text, 5, 2))
                    Catch
                        nn = -1
                    End Try
                    uFind = uFind & " and nomer=" & nn
                End If

                If Len(tShifr.Text) > 8 Then
                    Try
                        nt = CShort(Mid(tShifr.Text, 7, 3))
                    Catch
                        nt = -1
                    End Try
                    uFind = uFind & " and n_tab=" & nt
                End If

            End If
        Else
            If tNaim1.Text = "" And tNaim2.Text = "" Then
                Exit Sub
            Else

                ' AND checks two different columns, OR checks one column twice; an empty fragment
                ' becomes '%%' with AND, and takes the other fragment with OR, where '%%' would
                ' match every row.
                If usl.SelectedIndex = 0 Then
                    ' Quotes are doubled so that a fragment cannot close the SQL literal.
                    uFind = "z.sl1 like '%" & tNaim1.Text.Replace("'", "''") & "%' and l1.sl like '%" & tNaim2.Text.Replace("'", "''") & "%'"
                Else
                    uFind = "l.sl like '%" & IIf(tNaim1.Text = "", tNaim2.Text, tNaim1.Text).Replace("'", "''") & "%' or l.sl like '%" & IIf(tNaim2.Text = "", tNaim1.Text, tNaim2.Text).Replace("'", "''") & "%'"
                End If
            End If
        End If

        frmBBF = New frmBBFin '-----------------------------------------------------------24.06.10
        Me.Cursor = Cursors.WaitCursor
        frmBB.Hide()
        frmBBF.Show()
    End Sub
End Class
