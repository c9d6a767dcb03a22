' Works out packet charges one pricing tier per call, writing results into four charge fields
' (today and three months) from the matching packet-count fields on the form. Each call also
' appends a line describing the tier to the StringBuilder passed in, so calling it once per tier
' builds the plan text alongside the charges. A tier that starts at "0" with a nonzero rate
' replaces the charges outright, while tiers that start higher add to or overwrite what earlier
' tiers left, so the starting tier must run first. Errors are shown in a message box and logged,
' not passed to the caller.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "DB関連処理"

#Region "■ 単一計算処理 ■ ※■ パケット数  0 = 有り 1 = 無し　※"

    '***********************************************
    ' 機能      :  パケット計算処理(単体計算)
    ' 返り値    :  なし
    ' 機能説明  :  パケット価格計算処理(単体計算) ■ ※0 = 有り 1 = 無し　※
    '***********************************************
    Private Sub Get_Packet(ByVal PacketFrom As String, ByVal PacketTo As String, ByVal Rate As String, ByRef sb_Plan As System.Text.StringBuilder)

        ' PacketFrom is the tier's first packet, where "0" means the tier starts from zero. PacketTo
        ' is its last packet, where "" means there is no upper bound. Rate is the price per packet,
        ' where "0" means flat. These checks are exact text matches, so "00" or "0.0" take the
        ' numeric paths. The plan text is appended before any charge is worked out, so it is still
        ' added when a conversion below throws.
        Try

            ' The three text arguments pick one of seven tier shapes. PacketFrom decides whether
            ' the tier starts at zero, Rate whether it is flat, and PacketTo whether it has an
            ' upper end, except that a flat tier from zero never looks at PacketTo. Tiers from
            ' zero with a rate set each charge directly, and the others work from the charge
            ' already in the field.
            If PacketFrom = "0" Then
                If Rate = "0" Then

                    ' A flat tier from zero only contributes its plan line. No charge field is
                    ' written, so whatever the fields already hold is kept and the flat fee itself
                    ' is not added to them here.
                    sb_Plan.Append("　" & PacketTo & "ﾊﾟｹｯﾄまで定額" & vbCrLf)

                Else
                    If PacketTo = "" Then

                        ' An open-ended tier from zero charges every packet at Rate, so its plan
                        ' line shows only the rate because there is no cap to name.
                        sb_Plan.Append("　" & Rate & "円/ﾊﾟｹｯﾄ" & vbCrLf)

                        ' An empty packet field skips that period and leaves its charge untouched.
                        ' Non-numeric text in any field or in PacketFrom, PacketTo or Rate throws
                        ' and ends the whole calculation.
                        If txt_PacketToday.TextValue <> "" Then
                            ' The charge is assigned rather than added, so any value left by an
                            ' earlier call is discarded. For example, 2,000 packets at Rate 0.3
                            ' yields 600 whatever the field held before, and later tiers then add
                            ' to that amount.
                            txt_MoneyToday.TextValue = CType(txt_PacketToday.TextValue, Long) * CType(Rate, Decimal)
                        End If
                        If txt_PacketMonth1.TextValue <> "" Then
                            txt_MoneyMonth1.TextValue = CType(txt_PacketMonth1.TextValue, Long) * CType(Rate, Decimal)
                        End If
                        If txt_PacketMonth2.TextValue <> "" Then
                            txt_MoneyMonth2.TextValue = CType(txt_PacketMonth2.TextValue, Long) * CType(Rate, Decimal)
                        End If
                        If txt_PacketMonth3.TextValue <> "" Then
                            txt_MoneyMonth3.TextValue = CType(txt_PacketMonth3.TextValue, Long) * CType(Rate, Decimal)
                        End If

                    Else

                        ' With an upper end, the plan line names the cap as well as the rate. The
                        ' charges below are again assigned, not added, so they replace any earlier
                        ' value.
                        sb_Plan.Append("　" & PacketTo & "ﾊﾟｹｯﾄまで" & Rate & "円/ﾊﾟｹｯﾄ" & vbCrLf)

                        If txt_PacketToday.TextValue <> "" Then
                            ' Usage is capped at PacketTo, and the cap is inclusive. For example,
                            ' with PacketTo = 10000 and Rate = 0.05, 8,000 packets give 400 and
                            ' 15,000 packets give 500.
                            If CType(PacketTo, Long) >= CType(txt_PacketToday.TextValue, Long) Then
                                txt_MoneyToday.TextValue = CType(txt_PacketToday.TextValue, Long) * CType(Rate, Decimal)
                            Else
                                txt_MoneyToday.TextValue = CType(PacketTo, Long) * CType(Rate, Decimal)
                            End If
                        End If
                        If txt_PacketMonth1.TextValue <> "" Then
                            ' Each monthly field follows the same cap rule as today's on its own.
                            ' One period's packet count never affects another period's charge.
                            If CType(PacketTo, Long) >= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = CType(txt_PacketMonth1.TextValue, Long) * CType(Rate, Decimal)
                            Else
                                txt_MoneyMonth1.TextValue = CType(PacketTo, Long) * CType(Rate, Decimal)
                            End If
                        End If
                        If txt_PacketMonth2.TextValue <> "" Then
                            If CType(PacketTo, Long) >= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = CType(txt_PacketMonth2.TextValue, Long) * CType(Rate, Decimal)
                            Else
                                txt_MoneyMonth2.TextValue = CType(PacketTo, Long) * CType(Rate, Decimal)
                            End If
                        End If
                        If txt_PacketMonth3.TextValue <> "" Then
                            If CType(PacketTo, Long) >= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = CType(txt_PacketMonth3.TextValue, Long) * CType(Rate, Decimal)
                            Else
                                txt_MoneyMonth3.TextValue = CType(PacketTo, Long) * CType(Rate, Decimal)
                            End If
                        End If

                    End If
                End If
            Else
                ' Of the tiers that start above zero, only the open-ended flat one never reads the
                ' charge fields. The other three convert the current charge to Long before adding
                ' to it.
                If Rate = "0" Then
                    If PacketTo = "" Then

                        sb_Plan.Append("　" & PacketFrom & "ﾊﾟｹｯﾄ以上は定額" & vbCrLf)

                        ' Once a period reaches PacketFrom, its charge becomes the text 定額超過 instead
                        ' of a number. A tier run after this one would throw when it converts that
                        ' text to Long, so this must be the last tier applied for the plan.
                        If txt_PacketToday.TextValue <> "" Then
                            ' The test includes equality, so a period with exactly PacketFrom
                            ' packets is also marked. The marker replaces any amount earlier tiers
                            ' had built up for that period, and a period below PacketFrom keeps
                            ' its charge as it was.
                            If CType(PacketFrom, Long) <= CType(txt_PacketToday.TextValue, Long) Then
                                txt_MoneyToday.TextValue = "定額超過"
                            End If
                        End If
                        If txt_PacketMonth1.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = "定額超過"
                            End If
                        End If
                        If txt_PacketMonth2.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = "定額超過"
                            End If
                        End If
                        If txt_PacketMonth3.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = "定額超過"
                            End If
                        End If

                    Else

                        ' Rate is "0" on this path, so every amount added below is zero, and each
                        ' branch only stores the current charge again after converting it to Long.
                        ' That conversion still needs the field to hold a number, such as one
                        ' written by a tier from zero. An empty field or 定額超過 throws.
                        sb_Plan.Append("　" & PacketFrom & "ﾊﾟｹｯﾄ～" & PacketTo & "ﾊﾟｹｯﾄまで定額" & vbCrLf)

                        If txt_PacketToday.TextValue <> "" Then
                            ' The full-span test runs first here, the reverse of the order in the
                            ' priced bounded tier below. A count equal to PacketTo matches it, and
                            ' a count below PacketFrom matches neither branch and leaves the
                            ' charge as it is.
                            If CType(PacketTo, Long) <= CType(txt_PacketToday.TextValue, Long) Then
                                txt_MoneyToday.TextValue = CType(txt_MoneyToday.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketFrom, Long) <= CType(txt_PacketToday.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketToday.TextValue, Long) Then
                                txt_MoneyToday.TextValue = CType(txt_MoneyToday.TextValue, Long) + ((CType(txt_PacketToday.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth1.TextValue <> "" Then
                            If CType(PacketTo, Long) <= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = CType(txt_MoneyMonth1.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketFrom, Long) <= CType(txt_PacketMonth1.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = CType(txt_MoneyMonth1.TextValue, Long) + ((CType(txt_PacketMonth1.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth2.TextValue <> "" Then
                            If CType(PacketTo, Long) <= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = CType(txt_MoneyMonth2.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketFrom, Long) <= CType(txt_PacketMonth2.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = CType(txt_MoneyMonth2.TextValue, Long) + ((CType(txt_PacketMonth2.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth3.TextValue <> "" Then
                            If CType(PacketTo, Long) <= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = CType(txt_MoneyMonth3.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketFrom, Long) <= CType(txt_PacketMonth3.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = CType(txt_MoneyMonth3.TextValue, Long) + ((CType(txt_PacketMonth3.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If

                    End If
                Else
                    If PacketTo = "" Then

                        sb_Plan.Append("　" & PacketFrom & "ﾊﾟｹｯﾄ以上は" & Rate & "円/ﾊﾟｹｯﾄ" & vbCrLf)

                        ' Only the packets beyond PacketFrom are charged and added to the total. For
                        ' example, PacketFrom = 1000, Rate = 0.1 and 1,500 packets add 50.
                        If txt_PacketToday.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketToday.TextValue, Long) Then
                                ' The running charge is read back through a Long conversion, so a
                                ' fractional amount left by an earlier tier is rounded to a whole
                                ' number before this tier's share is added. For example, 400.05 is
                                ' read as 400. A period below PacketFrom matches nothing and is
                                ' left unchanged.
                                txt_MoneyToday.TextValue = CType(txt_MoneyToday.TextValue, Long) + ((CType(txt_PacketToday.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        ' The monthly fields repeat the same rule. Each one reads and writes only
                        ' its own pair of packet and charge fields.
                        If txt_PacketMonth1.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = CType(txt_MoneyMonth1.TextValue, Long) + ((CType(txt_PacketMonth1.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth2.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = CType(txt_MoneyMonth2.TextValue, Long) + ((CType(txt_PacketMonth2.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth3.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = CType(txt_MoneyMonth3.TextValue, Long) + ((CType(txt_PacketMonth3.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If

                    Else

                        ' A bounded priced tier names both ends in its plan line. A period below
                        ' PacketFrom fails both tests that follow, so its charge is left as
                        ' earlier tiers set it.
                        sb_Plan.Append("　" & PacketFrom & "ﾊﾟｹｯﾄ～" & PacketTo & "ﾊﾟｹｯﾄまで" & Rate & "円/ﾊﾟｹｯﾄ" & vbCrLf)

                        If txt_PacketToday.TextValue <> "" Then
                            ' A period inside the tier pays for the packets past PacketFrom, and a
                            ' period past PacketTo pays for the whole span. For example, with
                            ' PacketFrom = 1000, PacketTo = 5000 and Rate = 0.2, 3,000 packets add
                            ' 400 and 8,000 packets add 800. A count equal to PacketTo passes the
                            ' first test and gives the same amount the second test would.
                            If CType(PacketFrom, Long) <= CType(txt_PacketToday.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketToday.TextValue, Long) Then
                                txt_MoneyToday.TextValue = CType(txt_MoneyToday.TextValue, Long) + ((CType(txt_PacketToday.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketTo, Long) <= CType(txt_PacketToday.TextValue, Long) Then
                                txt_MoneyToday.TextValue = CType(txt_MoneyToday.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth1.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth1.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = CType(txt_MoneyMonth1.TextValue, Long) + ((CType(txt_PacketMonth1.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketTo, Long) <= CType(txt_PacketMonth1.TextValue, Long) Then
                                txt_MoneyMonth1.TextValue = CType(txt_MoneyMonth1.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth2.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth2.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = CType(txt_MoneyMonth2.TextValue, Long) + ((CType(txt_PacketMonth2.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketTo, Long) <= CType(txt_PacketMonth2.TextValue, Long) Then
                                txt_MoneyMonth2.TextValue = CType(txt_MoneyMonth2.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If
                        If txt_PacketMonth3.TextValue <> "" Then
                            If CType(PacketFrom, Long) <= CType(txt_PacketMonth3.TextValue, Long) And CType(PacketTo, Long) >= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = CType(txt_MoneyMonth3.TextValue, Long) + ((CType(txt_PacketMonth3.TextValue, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            ElseIf CType(PacketTo, Long) <= CType(txt_PacketMonth3.TextValue, Long) Then
                                txt_MoneyMonth3.TextValue = CType(txt_MoneyMonth3.TextValue, Long) + ((CType(PacketTo, Long) - CType(PacketFrom, Long)) * CType(Rate, Decimal))
                            End If
                        End If

                    End If
                End If
            End If

        Catch ex As Exception

            ' Any conversion failure above lands here. Periods updated before the failing one keep
            ' their new charges, and the rest keep their old ones. The exception is not rethrown,
            ' so the caller gets no sign of failure beyond the message box.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            ' The log entry starts with the method name and the current time from Now, followed by
            ' a row of ■ markers, then the exception message and a blank line that separates it
            ' from the next entry.
            Dim str As String = "■Get_Packet■" & Now & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            ' The log is written only after the message box is closed, because MessageBox.Show
            ' blocks until the user dismisses it. While the box is open, nothing has been logged.
            WriteText(str, "\log.txt", False, False)

        End Try

    End Sub

#End Region

#End Region

End Class
