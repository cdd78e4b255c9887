' Seeds the alert-info table with one default row holding two ratio limits and commits it so it
' reads as original data.
Option Explicit On

Imports System.Web

Imports ICD = DxIdentfierGeneric.clsICD_GEM_Parsing
Imports CwTaPn = AddInDBMng_CW.cwTextAreaParsing.clsText_Parsing.clsText_PSNoteIDs

Imports NuanceICD9 = CommonLibrary.clsMultiDxAssignInfo_Common.NuanceICD9

Imports CodingType = AddInDBMng_CW.AIAfx_CW.DxType
Imports ICD_Var_Tag = AddInDBMng_CW.cwDxVariables.cwICDDxEnums.cwEnumICDDxVariableTags

Partial Public Class clsPatStory_Common_CW_BL
    Partial Public Class ClaimWordsInfo

#Region "Alert Info"

        Private Sub AddInitAlertInfo()
            Dim dr As DataRow = m_dtAlertInfo.NewRow
            dr.Item(KEY_LEVEL_E_RATIO_LIMIT) = 50
            dr.Item(KEY_LEVEL_W_RATIO_LIMIT) = 75
            m_dtAlertInfo.Rows.Add(dr)

            ' AcceptChanges turns the added row's state to Unchanged, so later GetChanges calls or
            ' adapter updates will not report this default row as newly inserted.
            m_dtAlertInfo.AcceptChanges()

        End Sub

#End Region ' Alert Info

    End Class
End Class
