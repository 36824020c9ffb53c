Imports System.Globalization

Namespace cls共通

   ''' <summary>
   ''' Period bounds around a date: its week, its closing month, its fiscal quarter and its fiscal
   ''' year. Dates are yyyymmdd Integers.
   ''' </summary>
   Public Class mCls日付管理

      Public mintStartDate As Integer
      Public mintEndDate As Integer
      ''' <summary>First weekday, 1 = Sunday … 7 = Saturday (0 = Sunday).</summary>
      Public mint週開始 As Integer
      ''' <summary>First month of the fiscal year, 1–12 (0 = January).</summary>
      Public mint期首 As Integer
      ''' <summary>Closing day; 0 or 31 and over = month end.</summary>
      Public mint締日 As Integer

      Public mintStart週日付 As Integer
      Public mintEnd週日付 As Integer
      Public mintStart月日付 As Integer
      Public mintEnd月日付 As Integer
      Public mintStart４半日付 As Integer
      Public mintEnd４半日付 As Integer
      Public mintStart年日付 As Integer
      Public mintEnd年日付 As Integer

      ''' <summary>The week holding mintStartDate → mintStart週日付 / mintEnd週日付. False when it is no date.</summary>
      Public Function Fnc日付範囲取得() As Boolean
         Dim dtm As Date
         If FncDate(mintStartDate, dtm) = False Then
            Return False
         End If
         Dim int週開始 As Integer = mint週開始
         If int週開始 < 1 OrElse int週開始 > 7 Then
            int週開始 = 1
         End If
         Dim intSa As Integer = (CInt(dtm.DayOfWeek) + 1 - int週開始 + 7) Mod 7
         mintStart週日付 = FncInt(dtm.AddDays(-intSa))
         mintEnd週日付 = FncInt(dtm.AddDays(6 - intSa))
         Return True
      End Function

      ''' <summary>
      ''' The closing month, fiscal quarter and fiscal year holding mintStartDate → mintStart月日付 …
      ''' mintEnd年日付. A date after the closing day belongs to the next month. False when it is no date.
      ''' </summary>
      Public Function Fnc年月範囲取得() As Boolean
         Dim dtm As Date
         If FncDate(mintStartDate, dtm) = False Then
            Return False
         End If
         Dim int期首 As Integer = mint期首
         If int期首 < 1 OrElse int期首 > 12 Then
            int期首 = 1
         End If

         '締め月（その月の1日で表す）
         Dim dtm月 As New Date(dtm.Year, dtm.Month, 1)
         If dtm > Fnc締日(dtm月) Then
            dtm月 = dtm月.AddMonths(1)
         End If
         mintStart月日付 = FncInt(Fnc締日(dtm月.AddMonths(-1)).AddDays(1))
         mintEnd月日付 = FncInt(Fnc締日(dtm月))

         '期首から数えた月の位置 0–11
         Dim intIdx As Integer = (dtm月.Month - int期首 + 12) Mod 12

         Dim dtm４半 As Date = dtm月.AddMonths(-(intIdx Mod 3))
         mintStart４半日付 = FncInt(Fnc締日(dtm４半.AddMonths(-1)).AddDays(1))
         mintEnd４半日付 = FncInt(Fnc締日(dtm４半.AddMonths(2)))

         Dim dtm年 As Date = dtm月.AddMonths(-intIdx)
         mintStart年日付 = FncInt(Fnc締日(dtm年.AddMonths(-1)).AddDays(1))
         mintEnd年日付 = FncInt(Fnc締日(dtm年.AddMonths(11)))
         Return True
      End Function

      ''' <summary>The closing date of the month holding dtm月: the closing day, or the month end when shorter.</summary>
      Private Function Fnc締日(ByVal dtm月 As Date) As Date
         Dim intLast As Integer = Date.DaysInMonth(dtm月.Year, dtm月.Month)
         Dim intDay As Integer = mint締日
         If intDay <= 0 OrElse intDay > intLast Then
            intDay = intLast
         End If
         Return New Date(dtm月.Year, dtm月.Month, intDay)
      End Function

      Private Function FncDate(ByVal intDate As Integer, ByRef dtm As Date) As Boolean
         Return Date.TryParseExact(intDate.ToString("00000000"), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dtm)
      End Function

      Private Function FncInt(ByVal dtm As Date) As Integer
         Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
      End Function

   End Class

End Namespace
