' Puts fixed defaults into the form's connection boxes, sets both date pickers to today, fills and
' preselects two combo boxes, then calls selR.Initialize and returns True.
#Region "Imports 영역"
Imports pelnodexModCommon
Imports pelnodexCalculateStructure.ModCalStructure
#End Region

#Region "구조체 영역"

#End Region

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "메소드 영역"
    ''' <summary>
    ''' 초기 세팅
    ''' </summary>
    ''' <returns>성공유무</returns>
    ''' <remarks></remarks>
    Public Function firstSetting() As Boolean
        Dim blnRtn As Boolean = True

        '기본정보 세팅
        Me.txtServer.Text = "ORAHAN"
        Me.txtDataBase.Text = "ORAHAN"
        Me.txtID.Text = "orahan"
        Me.txtPassword.Text = "YOUR_DB_PASSWORD"

        ' Format gives a "yyyy-MM-dd" string, which is converted back to a date when assigned, so
        ' start and end dates both become today with no time part.
        Me.dtpSymd.Value = Format(Now(), "yyyy-MM-dd")
        Me.dtpEymd.Value = Format(Now(), "yyyy-MM-dd")

        '양방전환 초기세팅
        With cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            .Text = "0 양방자료"
        End With

        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            ' The business combo keeps its first item as the shown choice but is locked against
            ' user change.
            .Enabled = False
        End With

        selR.Initialize()

        ' blnRtn is never changed after it is set, so the result is always True.
        Return blnRtn
    End Function

#End Region

End Class
