' Sets up in-memory tables for applicant, inventor, agent and priority details inside the nested
' ApplicationData class, and reorders the agent table. SetInit creates five empty DataTables with
' fixed names, column names and types. SortAgentInfo then rebuilds the agent table in sorted order
' and renumbers it. SortAgentInfo reads m_dtAgentInfo, so that field must already hold a table,
' for example one made by SetInit, before it runs.
Imports PatStoryCW.GlobalSpace
Imports System.Data.SqlClient
Imports System.Net.Http
Imports Ionic.Zip
Imports Microsoft.Office.Interop.Word
Imports Newtonsoft.Json


Partial Public Class clsPatStory_DocCommon_CW

#Region " Application Class : 문서 종류에 따른 DISC 정보 클래스 "
    Partial Public Class ApplicationData
#Region "변수"
        'APPLICANT_INFO : 출원인 정보
        Private m_dtApplicantInfo As DataTable
        'INVENTOR_INFO : 발명자 정보
        Private m_dtInventorInfo As DataTable
        'AGENT_INFO : 대리인 정보
        Private m_dtAgentInfo As DataTable
        'PRIORITY : 우선권주장정보
        Private m_dtPriority As DataTable
        'PRIORITY_PARIS : PARIS조약에 근거한 우선권주장정보
        Private m_dtPriority_Paris As DataTable

#End Region

#Region " Sub SortAgentInfo() : 대리인 Sort "
        ''' <summary>
        ''' Sorts agent rows ascending by IS_APPOINT and then by IDX, and replaces m_dtAgentInfo
        ''' with a new table whose IDX values run 1, 2, 3 in the new order. For example, the rows
        ''' ("Y", 1), ("N", 2) and ("N", 5) come out as ("N", 1), ("N", 2) and ("Y", 3). IS_APPOINT
        ''' is a string column, so it is ordered as text.
        ''' </summary>
        Public Sub SortAgentInfo()
            Dim drs() As DataRow
            Dim dr As DataRow
            Dim dt_Temp As DataTable
            ' Clone copies only the schema, not the rows, so the new table starts empty with the
            ' same columns and the same TableName.
            dt_Temp = m_dtAgentInfo.Clone

            '1. 정렬 
            drs = m_dtAgentInfo.Select("", "IS_APPOINT, IDX")

            '2. 넣기
            For i As Integer = 0 To drs.Length - 1
                ' NewRow makes a detached row that follows the clone's schema; it joins the table
                ' only at Rows.Add below.
                dr = dt_Temp.NewRow

                ' Each column is filled by name from the sorted source row. This works because the
                ' clone has exactly the same columns as the source.
                For Each dcCol As DataColumn In dt_Temp.Columns
                    Dim sColName As String = dcCol.ColumnName
                    If sColName = "IDX" Then
                        '순번은 새로 매김
                        dr(sColName) = i + 1
                    Else
                        ' Every column except IDX keeps the value from the original row, so only
                        ' the numbering changes.
                        dr(sColName) = drs(i)(sColName)
                    End If
                Next
                '3. 넣기
                dt_Temp.Rows.Add(dr)
            Next

            ' Marks the added rows as Unchanged, so the rebuilt table reports no pending inserts.
            dt_Temp.AcceptChanges()
            ' Only the field reference changes. The previous table object is not modified and
            ' keeps its old row order.
            m_dtAgentInfo = dt_Temp

        End Sub
#End Region


#Region " Sub SetInit() 테이블 선언 "
        ''' <summary>
        ''' IDX is the only Integer column in each table and every other column is a string, so
        ''' dates, flags and numbers such as APPLICATION_DATE or IS_PCT are stored as text.
        ''' </summary>
        Private Sub SetInit()
            'APPLICANT_INFO : 출원인 정보
            Me.m_dtApplicantInfo = New DataTable
            Me.m_dtApplicantInfo.TableName = "APPLICANT_INFO"
            Me.m_dtApplicantInfo.Columns.Add("IDX", GetType(Integer))                '순번
            Me.m_dtApplicantInfo.Columns.Add("IS_COMPANY", GetType(String))         '법인여부
            Me.m_dtApplicantInfo.Columns.Add("COUNTRY", GetType(String))            '국가코드
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_NAME", GetType(String))     '출원인 이름
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_NAME_FOREIGN", GetType(String))     '출원인 이름 (외국어)
            Me.m_dtApplicantInfo.Columns.Add("DISC_NO", GetType(String))            '법인번호
            Me.m_dtApplicantInfo.Columns.Add("PRESIDENT", GetType(String))          '대표자
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_ADDRESS", GetType(String))  '출원인 주소
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_ADDRESS_FOREIGN", GetType(String))  '출원인 주소 (외국어)
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_TEL", GetType(String))      '출원인 전화번호
            Me.m_dtApplicantInfo.Columns.Add("APPLICANT_FAX", GetType(String))      '출원인 팩스
            Me.m_dtApplicantInfo.AcceptChanges()

            'INVENTOR_INFO : 발명자 정보
            Me.m_dtInventorInfo = New DataTable
            Me.m_dtInventorInfo.TableName = "INVENTOR_INFO"
            Me.m_dtInventorInfo.Columns.Add("IDX", GetType(Integer))                    '순번
            Me.m_dtInventorInfo.Columns.Add("INVENTOR", GetType(String))               '발명자
            Me.m_dtInventorInfo.Columns.Add("INVENTOR_ADDRESS", GetType(String))                '발명자 주소
            Me.m_dtInventorInfo.AcceptChanges()

            'AGENT_INFO : 대리인 정보
            Me.m_dtAgentInfo = New DataTable
            Me.m_dtAgentInfo.TableName = "AGENT_INFO"
            ' SortAgentInfo overwrites this column with 1-based positions, so any IDX values set
            ' before sorting are only used as the secondary sort key.
            Me.m_dtAgentInfo.Columns.Add("IDX", GetType(Integer))                   '순번
            Me.m_dtAgentInfo.Columns.Add("AGENT_TYPE", GetType(String))             '대리인형태
            ' SortAgentInfo uses this column name in its Select sort string. Renaming it here
            ' means that string must change too, or the sort will fail.
            Me.m_dtAgentInfo.Columns.Add("IS_APPOINT", GetType(String))             '대리인여부
            Me.m_dtAgentInfo.Columns.Add("DISC_NO", GetType(String))                '대리인번호
            Me.m_dtAgentInfo.Columns.Add("AGENT_ADDRESS", GetType(String))          '대리인주소
            Me.m_dtAgentInfo.Columns.Add("AGENT_NAME", GetType(String))             '대리인이름
            Me.m_dtAgentInfo.Columns.Add("PRESIDENT", GetType(String))              '대표자 이름
            Me.m_dtAgentInfo.Columns.Add("AGENT_TEL", GetType(String))              '대리인 전화번호
            Me.m_dtAgentInfo.Columns.Add("AGENT_FAX", GetType(String))              '대리인 팩스
            Me.m_dtAgentInfo.Columns.Add("AGENT_CONTACT_INFO", GetType(String))     '대리인 담당자
            Me.m_dtAgentInfo.AcceptChanges()

            'PRIORITY : 우선권주장정보
            Me.m_dtPriority = New DataTable
            Me.m_dtPriority.TableName = "PRIORITY"
            Me.m_dtPriority.Columns.Add("IDX", GetType(Integer))                        '순번
            Me.m_dtPriority.Columns.Add("IS_PCT", GetType(String))                     'PCT출원여부
            Me.m_dtPriority.Columns.Add("APPLICATION_NO", GetType(String))              '출원번호
            Me.m_dtPriority.Columns.Add("APPLICATION_DATE", GetType(String))            '출원일
            Me.m_dtPriority.Columns.Add("IS_TOKKYO", GetType(String))                   '특허청제출유무
            Me.m_dtPriority.Columns.Add("SEIRI_NO", GetType(String))                    '정리번호
            Me.m_dtPriority.AcceptChanges()

            'PRIORITY_PARIS : PARIS조약에 근거한 우선권주장정보
            Me.m_dtPriority_Paris = New DataTable
            Me.m_dtPriority_Paris.TableName = "PRIORITY_PARIS"
            Me.m_dtPriority_Paris.Columns.Add("IDX", GetType(Integer))                  '순번
            Me.m_dtPriority_Paris.Columns.Add("COUNTRY_NAME", GetType(String))         '국가명
            Me.m_dtPriority_Paris.Columns.Add("APPLICATION_DATE", GetType(String))     '출원일
            Me.m_dtPriority_Paris.Columns.Add("APPLICATION_NO", GetType(String))       '출원번호
            Me.m_dtPriority_Paris.Columns.Add("OFFER_CERTIFICATE", GetType(String))    '증명서발행기관
            Me.m_dtPriority_Paris.Columns.Add("APPLICATION_NO_OFFER", GetType(String)) '증명서발행번호
            Me.m_dtPriority_Paris.AcceptChanges()
        End Sub
#End Region

    End Class
#End Region
End Class
