' Holds an application's applicant, inventor, agent, priority and Paris-route priority data as
' in-memory DataTables. SetInit builds each table empty, with an integer IDX column followed by
' string columns. SortAgentInfo reorders the agent rows by IS_APPOINT and then IDX, and swaps in a
' fresh table whose IDX runs 1 to n in the new order. SortAgentInfo needs m_dtAgentInfo to have
' been created by SetInit first, because calling Clone on Nothing throws.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data

Partial Public Class clsPatStory_DocCommon_CW

#Region "内部Class定義..."

#Region "ApplicationData Class定義..."
    Partial Public Class ApplicationData

        ''' <summary>
        ''' SetInit replaces these tables, and SortAgentInfo replaces the agent table, rather than
        ''' clearing them. Any reference taken to an earlier table object stops seeing later data.
        ''' </summary>
        Private m_dtApplicantInfo As System.Data.DataTable '出願人
        Private m_dtInventorInfo As System.Data.DataTable '発明者
        Private m_dtAgentInfo As System.Data.DataTable '代理人
        Private m_dtPriority As System.Data.DataTable '優先権
        ''' <summary>
        ''' Kept apart from m_dtPriority because its columns differ: country name and certificate
        ''' request instead of IS_PCT, IS_TOKKYO and SEIRI_NO.
        ''' </summary>
        Private m_dtPriority_Paris As System.Data.DataTable ' パリルート優先権

        '代理人情報のソート
        Public Sub SortAgentInfo()

            Dim drs As DataRow()
            Dim dr As DataRow
            Dim dtb_Work As System.Data.DataTable

            ' Clone copies the table name and columns but no rows. The work table therefore
            ' matches the agent schema exactly, which the by-name copy below relies on.
            dtb_Work = Me.m_dtAgentInfo.Clone

            '代理人区分、データIDの順に格納
            drs = Me.m_dtAgentInfo.Select("", "IS_APPOINT, IDX")
            ' On an empty agent table the loop does not run, and the result is an empty table with
            ' the same schema.
            For lngIx_drs As Integer = 0 To drs.Length - 1

                dr = dtb_Work.NewRow

                For Each dc As DataColumn In dtb_Work.Columns
                    Dim colName As String
                    colName = dc.ColumnName

                    If colName = "IDX" Then
                        ' IDX is renumbered to the 1-based sorted position, so the old IDX values
                        ' are discarded. In the example above, the rows become IDX 1, 2, 3 in
                        ' their new order.
                        dr(colName) = lngIx_drs + 1
                    Else
                        ' All other columns are copied by name from the sorted source row.
                        dr(colName) = drs(lngIx_drs)(colName)
                    End If
                Next

                dtb_Work.Rows.Add(dr)
            Next
            ' Marks the added rows as Unchanged, so the rebuilt table reports no pending changes.
            dtb_Work.AcceptChanges()

            ' The old agent table object is dropped here, and only the sorted copy remains.
            Me.m_dtAgentInfo = dtb_Work

        End Sub

        ''' <summary>
        ''' Creates every table empty, so calling it again discards any rows already loaded.
        ''' </summary>
        Private Sub SetInit()

            '出願人情報
            Me.m_dtApplicantInfo = New DataTable
            Me.m_dtApplicantInfo.TableName = "APPLICANT_INFO"
            ' Only IDX is typed Integer; every other column in these tables is String, including
            ' dates and phone numbers.
            Me.m_dtApplicantInfo.Columns.Add("IDX", GetType(Integer))                                       'データID
            Me.m_dtApplicantInfo.Columns.Add("IS_COMPANY", GetType(String))                                 '法人区分
            Me.m_dtApplicantInfo.Columns.Add("COUNTRY", GetType(String))                                    '国名(種別用)
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_NAME", GetType(String))                             '出願人名称
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_NAME_FOREIGN", GetType(String))                     '出願人名称<外国語>
            Me.m_dtApplicantInfo.Columns.Add("DISC_NO", GetType(String))                                    '識別番号
            Me.m_dtApplicantInfo.Columns.Add("PRESIDENT", GetType(String))                                  '代表者名
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_ADDRESS", GetType(String))                          '住所
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_ADDRESS_FOREIGN", GetType(String))                  '住所<外国語>
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_TEL", GetType(String))                              '電話番号
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_FAX", GetType(String))                              'FAX番号
            Me.m_dtApplicantInfo.AcceptChanges()

            '発明者情報
            Me.m_dtInventorInfo = New DataTable
            Me.m_dtInventorInfo.TableName = "INVENTOR_INFO"
            Me.m_dtInventorInfo.Columns.Add("IDX", GetType(Integer))                                       'データID
            Me.m_dtInventorInfo.Columns.Add("INVENTOR", GetType(String))                                    '発明者名
            Me.m_dtInventorInfo.Columns.Add("INVENTOR_ADDRESS", GetType(String))                            '発明者住所
            Me.m_dtInventorInfo.AcceptChanges()

            '代理人情報
            Me.m_dtAgentInfo = New DataTable
            Me.m_dtAgentInfo.TableName = "AGENT_INFO"
            ' SortAgentInfo names IDX and IS_APPOINT in a sort string, so renaming either column
            ' breaks that sort at run time.
            Me.m_dtAgentInfo.Columns.Add("IDX", GetType(Integer))                                           'データID
            Me.m_dtAgentInfo.Columns.Add("AGENT_TYPE", GetType(String))                                     '代理人種別
            Me.m_dtAgentInfo.Columns.Add("IS_APPOINT", GetType(String))                                     '代理人区分
            Me.m_dtAgentInfo.Columns.Add("DISC_NO", GetType(String))                                        '識別番号
            Me.m_dtAgentInfo.Columns.Add("AGENT_ADDRESS", GetType(String))                                  '代理人住所
            Me.m_dtAgentInfo.Columns.Add("AGENT_NAME", GetType(String))                                     '代理人名
            Me.m_dtAgentInfo.Columns.Add("PRESIDENT", GetType(String))                                      '代表者氏名
            Me.m_dtAgentInfo.Columns.Add("AGENT_TEL", GetType(String))                                      '電話番号
            Me.m_dtAgentInfo.Columns.Add("AGENT_FAX", GetType(String))                                      'FAX番号
            Me.m_dtAgentInfo.Columns.Add("AGENT_CONTACT_INFO", GetType(String))                             '連絡先情報
            Me.m_dtAgentInfo.AcceptChanges()

            '優先基礎情報
            Me.m_dtPriority = New DataTable
            Me.m_dtPriority.TableName = "PRIORITY"
            Me.m_dtPriority.Columns.Add("IDX", GetType(Integer))                                           'データID
            Me.m_dtPriority.Columns.Add("IS_PCT", GetType(String))                                         'PCTルート区分
            Me.m_dtPriority.Columns.Add("APPLICATION_NO", GetType(String))                                  '出願番号
            ' Dates are held as text, so any ordering or comparison on them is textual.
            Me.m_dtPriority.Columns.Add("APPLICATION_DATE", GetType(String))                                '出願日
            Me.m_dtPriority.Columns.Add("IS_TOKKYO", GetType(String))
            Me.m_dtPriority.Columns.Add("SEIRI_NO", GetType(String))
            Me.m_dtPriority.AcceptChanges()

            'パリルート優先基礎情報
            Me.m_dtPriority_Paris = New DataTable
            Me.m_dtPriority_Paris.TableName = "PRIORITY_PARIS"
            Me.m_dtPriority_Paris.Columns.Add("IDX", GetType(Integer))                                     'データID
            Me.m_dtPriority_Paris.Columns.Add("COUNTRY_NAME", GetType(String))                             '(パリルート)国名
            Me.m_dtPriority_Paris.Columns.Add("APPLICATION_DATE", GetType(String))                          '(パリルート)出願日
            Me.m_dtPriority_Paris.Columns.Add("APPLICATION_NO", GetType(String))                           '(パリルート)出願番号
            Me.m_dtPriority_Paris.Columns.Add("OFFER_CERTIFICATE", GetType(String))                         '(パリルート)証明書発行の要否
            ' Unlike the other columns of this table, this one carries no label.
            Me.m_dtPriority_Paris.Columns.Add("APPLICATION_NO_OFFER", GetType(String))
            Me.m_dtPriority_Paris.AcceptChanges()

        End Sub

    End Class
#End Region

#End Region

End Class
