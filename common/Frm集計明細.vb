Imports System.Data.OracleClient

Namespace Frm集計明細

   ''' <summary>
   ''' The aggregation form: the caller sets the parameters and calls ShowDialog; when shown, the form
   ''' totals URTZM in one SQL into gudtOutTable_1 and closes itself.
   ''' </summary>
   Public Class mFrm集計明細
      Inherits System.Windows.Forms.Form

      ''' <summary>A key column: its group level and its range filter.</summary>
      Public Structure 基本項目
         Public intGroup As Integer
         Public blnWhereFlag As Boolean
         Public lngFrom As Long
         Public lngTo As Long
      End Structure

      ''' <summary>A total to fetch.</summary>
      Public Structure 明細項目
         Public blnGetFlag As Boolean
      End Structure

      ''' <summary>An extra item to fetch.</summary>
      Public Structure 取得項目
         Public blnGetFlag As Boolean
      End Structure

      ''' <summary>A sort entry.</summary>
      Public Structure ソート項目
         Public intItem As Integer
         Public blnDesc As Boolean
      End Structure

      ''' <summary>An optimizer hint, placed right after SELECT.</summary>
      Public Structure ヒント項目
         Public strHinto As String
      End Structure

      ' intGroup is the slot's order level, starting at 0 (the caller puts the store at level 0);
      ' subPara_new sets -1, which means not grouped.
      Const C_グループなし As Integer = -1

      Const C_単価 As Integer = 51
      Const C_ヒント_URTZM As Integer = 4

      Public gcnnMate As OracleConnection
      Public gintDataTableNo As Integer
      Public gintBaraType As Integer
      Public gblnFrmDisp As Boolean
      Public gintTanaDate As Integer

      Public gPara基本(21) As 基本項目
      Public gPara明細(12) As 明細項目
      Public gPara取得(51) As 取得項目
      Public gParaヒント(4) As ヒント項目

      Public gudtOutTable_1 As New DataTable

      Public Sub New()
         Me.Text = "集計"
         Me.ShowInTaskbar = False
         subPara_new()
      End Sub

      ''' <summary>Fresh parameters (nothing grouped, filtered or fetched) and an empty result.</summary>
      Public Sub subPara_new()
         ReDim gPara基本(21)
         ReDim gPara明細(12)
         ReDim gPara取得(51)
         ReDim gParaヒント(4)
         For intCnt As Integer = 0 To gPara基本.Length - 1
            gPara基本(intCnt).intGroup = C_グループなし
         Next
         gudtOutTable_1 = New DataTable
      End Sub

      ' Each showing starts the fetch from a timer: Mono raises Shown only on a form's first showing, and
      ' its modal loop notices a Close() made from BeginInvoke only at the next window message, which a
      ' timer's tick is.
      Private WithEvents mtmr集計 As New Timer With {.Interval = 1}

      Private Sub mFrm集計明細_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
         If Me.Visible Then
            mtmr集計.Start()
         End If
      End Sub

      Private Sub mtmr集計_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtmr集計.Tick
         mtmr集計.Stop()
         sub集計実行()
      End Sub

      ''' <summary>Fills gudtOutTable_1 and closes; on an error the result stays empty.</summary>
      Private Sub sub集計実行()
         Try
            subData取得()
         Catch ex As Exception
            gudtOutTable_1 = New DataTable
            MsgBox(ex.Message)
         Finally
            Me.Close()
         End Try
      End Sub

      ''' <summary>The URTZM column of a gPara基本 slot; "" for a slot without one.</summary>
      Private Function fnc項目名(ByVal intSlot As Integer) As String
         Select Case intSlot
            Case 1 : Return "HIZUKE"
            Case 3 : Return "TENPO"
            Case 4 : Return "DBNRI"
            Case 5 : Return "BUNRI"
            Case 6 : Return "BUMON"
            Case 7 : Return "SIIRE"
            Case 8 : Return "MAKER"
            Case 9 : Return "CLASS"
            Case 10 : Return "SYOHN"
            Case 11 : Return "TANTO"
            Case 12 : Return "TOKUI"
            Case 15 : Return "REPORT"
            Case 19 : Return "ITAKU"
            Case 20 : Return "REGNO"
            Case 21 : Return "URKIN"
         End Select
         Return ""
      End Function

      ''' <summary>Builds the one SQL from the parameters and fills gudtOutTable_1.</summary>
      Private Sub subData取得()
         Dim lstGroup As New List(Of Integer)         'グループ項目（スロット）
         Dim lstSelect As New List(Of String)
         Dim lstCol As New List(Of String)
         Dim lstWhere As New List(Of String)
         Dim strSql As String
         Dim strCol As String

         For intSlot As Integer = 0 To gPara基本.Length - 1
            If fnc項目名(intSlot) <> "" Then
               ' The unit price asked through gPara取得 is grouped, after the levels, unless already grouped.
               If gPara基本(intSlot).intGroup > C_グループなし OrElse (intSlot = 21 AndAlso gPara取得(C_単価).blnGetFlag) Then
                  lstGroup.Add(intSlot)
               End If
            End If
         Next
         ' Ordered by level; a slot without a level goes last.
         lstGroup.Sort(Function(a, b)
                          Dim intA As Integer = If(gPara基本(a).intGroup > C_グループなし, gPara基本(a).intGroup, Integer.MaxValue)
                          Dim intB As Integer = If(gPara基本(b).intGroup > C_グループなし, gPara基本(b).intGroup, Integer.MaxValue)
                          If intA <> intB Then Return intA.CompareTo(intB)
                          Return a.CompareTo(b)
                       End Function)

         For Each intSlot As Integer In lstGroup
            strCol = fnc項目名(intSlot)
            lstCol.Add(strCol)
            lstSelect.Add(strCol & " AS ""G" & strCol & """")
         Next

         If gPara明細(2).blnGetFlag Then
            lstSelect.Add("SUM(KOSU) AS ""URIALL_KOSU""")         '売上数量
         End If
         If gPara明細(4).blnGetFlag Then
            lstSelect.Add("SUM(URKEI) AS ""URIALL_URKEI""")         '売価
         End If
         If gPara明細(7).blnGetFlag Then
            lstSelect.Add("SUM(SORI) AS ""URIALL_SORI""")         '粗利額
            lstSelect.Add("SUM(DKEI) AS ""URIALL_DKEI""")         '原価
         End If

         Using cmd As New OracleCommand("", gcnnMate)
            For intSlot As Integer = 0 To gPara基本.Length - 1
               strCol = fnc項目名(intSlot)
               If strCol <> "" AndAlso gPara基本(intSlot).blnWhereFlag Then
                  lstWhere.Add(strCol & " BETWEEN :F" & intSlot & " AND :T" & intSlot)
                  cmd.Parameters.AddWithValue("F" & intSlot, gPara基本(intSlot).lngFrom)
                  cmd.Parameters.AddWithValue("T" & intSlot, gPara基本(intSlot).lngTo)
               End If
            Next

            strSql = "SELECT " & gParaヒント(C_ヒント_URTZM).strHinto & " " & String.Join(", ", lstSelect.ToArray()) & " FROM URTZM"
            If lstWhere.Count > 0 Then
               strSql = strSql & " WHERE " & String.Join(" AND ", lstWhere.ToArray())
            End If
            If lstCol.Count > 0 Then
               strSql = strSql & " GROUP BY " & String.Join(", ", lstCol.ToArray())
               strSql = strSql & " ORDER BY " & String.Join(", ", lstCol.ToArray())
            End If
            cmd.CommandText = strSql

            gudtOutTable_1 = New DataTable
            Using adp As New OracleDataAdapter(cmd)
               adp.Fill(gudtOutTable_1)
            End Using
         End Using
      End Sub

   End Class

End Namespace
