Option Explicit On
Imports System.Data

Partial Public Class clsPatStory_Common_CW_BL


    Partial Public Class ClaimWordsInfo


        'Adds a blank row with the defaults to the alert info table.
        ' This method should be used each time we add an alert to prevent
        ' errors if the default columns values are not entered
        Private Sub AddInitAlertInfo()
            Dim drNew As DataRow
            ' Columns not set below keep their column default or DBNull.
            drNew = m_dtAlertInfo.NewRow()
            'Default the E threshold to 50 and W to 75 (until otherwise noted in database and elsewhere in the code...
            drNew(KEY_LEVEL_E_RATIO_LIMIT) = 50
            drNew(KEY_LEVEL_W_RATIO_LIMIT) = 75
            m_dtAlertInfo.Rows.Add(drNew)
            ' AcceptChanges commits every pending row in the table, so this default row is not
            ' reported as added.
            m_dtAlertInfo.AcceptChanges()
        End Sub

    End Class

End Class
