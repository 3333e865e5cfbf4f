' Document_Approver.vb
Option Explicit On
Option Strict On

Imports MM_Document
Imports MM_CommonFunctions
Imports System.Data
Imports MM_Mail
Imports System.Diagnostics

''' <summary>
''' Document_Approver  
''' </summary>
Module DocumentApprover
    ''' <summary>
    ''' Writes to the Application log under the source "MMService". Every failure path below logs
    ''' here as an Error entry before it returns or carries on.
    ''' </summary>
    Private ObjEventLog As New EventLog("Application", ".", "MMService")
    Private objMail As New Mail
    ''' <summary>
    ''' The Document and CommonFunctions helpers are built once, when the module is first used, from
    ''' the provider and connection read by MM_ReadServiceSetting. Every call to DocumentApprovers
    ''' shares them.
    ''' </summary>
    Private objDocument As New Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Private objCommonFunc As New CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    ''' <summary>
    ''' These tables and the scalar fields below hold the row being worked on. Each is overwritten
    ''' for every review row, so no value carries meaning between runs.
    ''' </summary>
    Private DocumentReviewDT As DataTable
    Private WatchDT As DataTable
    Private UserDT As DataTable
    Private DocumentDT As DataTable
    Private ALERT_TYPE As String
    Private ALERT_VERSION As String = ""
    Private ALERT_REF As Integer
    Private ALERT_DESC As String
    Dim USER_ID As Integer
    Dim DOC_DESC As String = ""
    Dim DOC_REF As String = ""
    Dim DOC_VERSION As String = ""
    Dim docdt As DataTable
  
    Private ExternailMail As String
    Private MailMessage As String
    Private MailSubject As String
    ''' <summary>
    ''' doc_no and SUBMISSION_BY are kept as strings taken from the document detail row. They are
    ''' converted with CInt where they are used as keys, so both columns must hold whole numbers.
    ''' </summary>
    Private doc_no As String
    Private SUBMISSION_BY As String
    ''' <summary>
    ''' This is the per-review list of pending database steps. The update and insert calls receive
    ''' it, and the execute call that ends each branch receives the same list.
    ''' </summary>
    Private TransForApproveDoc As ArrayList
    Private retCode As Integer
    ''' <summary>
    ''' Works through each review row from the selection and, by its STATUS and NEXT_ACTION,
    ''' replaces the matching alert and updates the document. A reviewer whose NEXT_ACTION is R or A
    ''' gets a review or approval alert. Once no review of a document is pending, or comments are
    ''' returned, the submitter is alerted instead. A failed transaction ends the whole call,
    ''' leaving later rows for the next run.
    ''' </summary>
    Public Sub DocumentApprovers()
        ObjEventLog.WriteEntry("Call for Document Approvers Proc")
        ' A Nothing result skips all work, and an empty table runs the loop zero times.
        DocumentReviewDT = objDocument.SERVICE_DOC_APPROV_SEL_MMDOCREVIEW()
        If Not DocumentReviewDT Is Nothing Then
            Dim DocumentReviewDR As DataRow, DocDr As DataRow
            For Each DocumentReviewDR In DocumentReviewDT.Rows
                ' A fresh list for each review row keeps the steps of one review out of the next
                ' review's transaction.
                TransForApproveDoc = New ArrayList

                ' The inner loop runs once per detail row, and each pass refreshes the DOC_*
                ' fields used in the alert text.
                docdt = objDocument.GetDocumentDetailForDoc(CInt(DocumentReviewDR("DOC_NO")))
                For Each DocDr In docdt.Rows
                    DOC_DESC = CStr(DocDr("DOC_DESC"))
                    DOC_REF = CStr(DocDr("DOC_REF"))
                    DOC_VERSION = CStr(DocDr("VERSION"))
                    doc_no = CStr(DocDr("DOC_NO"))
                    SUBMISSION_BY = CStr(DocDr("SUBMISSION_BY"))
                    ' UserDT is the reviewer's own user record. The USER_ACTIVE value in its first
                    ' row decides whether the reviewer is sent an alert.
                    UserDT = objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CInt(DocumentReviewDR("USER_ID")))
                    ' A null STATUS is treated like "P", a review still open for this user.
                    ' DBNull.ToString gives an empty string, so the second test simply does not
                    ' match on null.
                    If IsDBNull(DocumentReviewDR("STATUS")) Or DocumentReviewDR("STATUS").ToString = "P" Then
                        ' With no next action left, the reviewer's "D" alert is cleared and the
                        ' review row is updated.
                        If IsDBNull(DocumentReviewDR("NEXT_ACTION")) Then
                            'delete from alert
                            If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(DocumentReviewDR("USER_ID").ToString), "D", CInt(DocumentReviewDR("DOC_NO"))) Then
                                ' The delete takes no list and reports its own result. On failure
                                ' the method returns, so the review update below is not run.
                                If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentReviewDR("DOC_NO")), CInt(DocumentReviewDR("USER_ID").ToString), "D") = RecordStatus.TRANSACTION_FAILED Then
                                    ObjEventLog.WriteEntry("Error occured while performing DB operation", EventLogEntryType.Error)
                                    Return
                                End If
                            End If
                            ' This branch ends with SERVICE_WATCH_DOC_EXECUTE_TRANS, while the
                            ' other branches call SERVICE_WATCH_NODE_EXECUTE_TRANS with the list.
                            objDocument.SERVICE_DOC_APPROV_UPD_MMDOCRVW(TransForApproveDoc, CStr(DocumentReviewDR("USER_ID")), CInt(DocumentReviewDR("DOC_NO")))
                            If objDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForApproveDoc) = RecordStatus.TRANSACTION_FAILED Then
                                ObjEventLog.WriteEntry("Error while processig Transaction", EventLogEntryType.Error)
                                Return
                            End If
                        ElseIf DocumentReviewDR("NEXT_ACTION").ToString = "R" Then
                           
                            'Review Alert 
                            If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(DocumentReviewDR("USER_ID").ToString), "R", CInt(DocumentReviewDR("DOC_NO"))) Then
                                ' Any older "R" alert for this user and document is removed first,
                                ' so the insert below leaves one review alert rather than two.
                                If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentReviewDR("DOC_NO")), CInt(DocumentReviewDR("USER_ID").ToString), "R") = RecordStatus.TRANSACTION_FAILED Then
                                    ObjEventLog.WriteEntry("Error occured while performaing DB operation", EventLogEntryType.Error)
                                    Return

                                End If
                            End If

                            ' An inactive reviewer gets no alert, but the document update below is
                            ' still queued and executed.
                            If UserDT.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                                'Insert data in Alert
                                ALERT_REF = CInt(DocumentReviewDR("DOC_NO"))
                                ALERT_TYPE = "R"
                                USER_ID = CInt(DocumentReviewDR("USER_ID"))
                                ' The text is built from DOC_REF and DOC_DESC of the last detail
                                ' row read for this document.
                                ALERT_DESC = "Documnet need your REVIEW. Document is reference " & DOC_REF & " titled " & DOC_DESC

                                objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, CInt(DocumentReviewDR("USER_ID")), CInt(DocumentReviewDR("DOC_NO")), ALERT_DESC, DOC_VERSION, "R")
                            End If
                            ' This step is queued whether or not an alert was inserted, so the
                            ' execute call below always has at least this step.
                            objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, CInt(DocumentReviewDR("DOC_NO")))
                            'execute sub processes
                            If objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = RecordStatus.TRANSACTION_FAILED Then
                                ObjEventLog.WriteEntry("Error occured while executing the pending transactions", EventLogEntryType.Error)
                                Return
                            End If
                        ElseIf DocumentReviewDR("NEXT_ACTION").ToString = "A" Then
                           
                            ' A failed delete in this branch logs an error and continues to the
                            ' insert.
                            If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(DocumentReviewDR("USER_ID").ToString), "A", CInt(DocumentReviewDR("DOC_NO"))) Then
                                If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentReviewDR("DOC_NO")), CInt(DocumentReviewDR("USER_ID").ToString), "A") = RecordStatus.TRANSACTION_FAILED Then
                                    ObjEventLog.WriteEntry("Error while performing DB operation", EventLogEntryType.Error)

                                End If
                            End If
                            ' The same rule as the review branch applies: only a reviewer whose
                            ' USER_ACTIVE is "Y" is alerted.
                            If UserDT.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                                'Insert data in Alert
                                ALERT_REF = CInt(DocumentReviewDR("DOC_NO"))
                                ALERT_TYPE = "A"
                                USER_ID = CInt(DocumentReviewDR("USER_ID"))
                                ALERT_DESC = "Documnet need your APPROVAL. Document is reference " & DOC_REF & " titled " & DOC_DESC

                                objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, CInt(DocumentReviewDR("USER_ID")), CInt(DocumentReviewDR("DOC_NO")), ALERT_DESC, DOC_VERSION, "A")
                            End If
                            objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, CInt(DocumentReviewDR("DOC_NO")))

                            'execute sub processes
                            If objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = RecordStatus.TRANSACTION_FAILED Then
                                ObjEventLog.WriteEntry("Error occured while executing the pending transactions", EventLogEntryType.Error)
                                Return
                            End If
                        End If

                    ElseIf DocumentReviewDR("STATUS").ToString = "D" Or DocumentReviewDR("STATUS").ToString = "A" Or DocumentReviewDR("STATUS").ToString = "R" Then
                        Dim ReviewsForDocDT As DataTable
                        Dim PendingReviews As DataRow()
                        'first check for approval status in mmdocreview
                        ' Reads every review row of this document, not just the current one.
                        ReviewsForDocDT = objCommonFunc.SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC(CInt(doc_no))

                        If Not ReviewsForDocDT Is Nothing Then
                            ' If the lookup returns Nothing, PendingReviews stays Nothing and nothing
                            ' is queued for this row.
                            PendingReviews = ReviewsForDocDT.Select("STATUS = 'P'")
                        End If

                        ' Example: document 42 has reviews with statuses A and P. Select returns
                        ' one row, so only the document update runs. Once the last review leaves
                        ' P, Select returns none and the else branch alerts the submitter.
                        If Not IsNothing(PendingReviews) Then

                            ' While any review is still pending, only the document update is
                            ' run and no completion alert is raised.
                            If PendingReviews.Length > 0 Then
                                ' With reviews still pending, the list holds just this update
                                ' before it is executed.
                                objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, CInt(DocumentReviewDR("DOC_NO")))
                                If objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = RecordStatus.TRANSACTION_FAILED Then
                                    ObjEventLog.WriteEntry("Error occured while executing the pending transactions", EventLogEntryType.Error)
                                    Return
                                End If


                            Else
                                ' The submitter's existing "D" alert is removed before a new one
                                ' is inserted. A failed delete is logged and the insert still goes
                                ' ahead.
                                If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(SUBMISSION_BY), "D", CInt(DocumentReviewDR("DOC_NO"))) Then
                                    If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentReviewDR("DOC_NO")), CInt(SUBMISSION_BY), "D") = RecordStatus.TRANSACTION_FAILED Then
                                        ObjEventLog.WriteEntry("Error while performing DB operation", EventLogEntryType.Error)
                                    End If
                                End If

                                ' The alert goes to the submitter, so the submitter's record
                                ' is checked.
                                If objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CInt(SUBMISSION_BY)).Rows(0)("USER_ACTIVE").ToString = "Y" Then
                                    'Insert data in Alert
                                    ALERT_REF = CInt(DocumentReviewDR("DOC_NO"))
                                    ' Type "D" is reused here for the completion alert, which is
                                    ' why the delete above looks for "D" under the submitter.
                                    ALERT_TYPE = "D"
                                    USER_ID = CInt(SUBMISSION_BY)
                                    ALERT_DESC = "Document review has been completed. Document is reference " & DOC_REF & " titled " & DOC_DESC

                                    ' Unlike the reviewer branches, this insert passes the USER_ID
                                    ' and ALERT_TYPE fields just set rather than literal values.
                                    objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, USER_ID, CInt(DocumentReviewDR("DOC_NO")), ALERT_DESC, DOC_VERSION, ALERT_TYPE)
                                End If
                                objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, CInt(DocumentReviewDR("DOC_NO")))

                                'execute sub processes
                                If objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = RecordStatus.TRANSACTION_FAILED Then
                                    ObjEventLog.WriteEntry("Error occured while executing the pending transactions", EventLogEntryType.Error)
                                    Return
                                End If
                            End If


                        End If


                    ElseIf DocumentReviewDR("STATUS").ToString = "C" Then
                        ' "C" marks comments returned. The submitter is alerted straight away,
                        ' with no check for other pending reviews, after any older "D" alert for
                        ' them is removed.
                        If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(SUBMISSION_BY), "D", CInt(DocumentReviewDR("DOC_NO"))) Then
                            If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentReviewDR("DOC_NO")), CInt(SUBMISSION_BY), "D") = RecordStatus.TRANSACTION_FAILED Then
                                ObjEventLog.WriteEntry("Error while performing DB operation", EventLogEntryType.Error)

                            End If
                        End If


                        ' Only an active submitter is alerted, and the document update below runs
                        ' either way.
                        If objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CInt(SUBMISSION_BY)).Rows(0)("USER_ACTIVE").ToString = "Y" Then
                            'Insert data in Alert
                            ALERT_REF = CInt(DocumentReviewDR("DOC_NO"))
                            ALERT_TYPE = "C"
                            USER_ID = CInt(SUBMISSION_BY)
                            ALERT_DESC = "Comments returned on latest version of document. Document is reference " & DOC_REF & " titled " & DOC_DESC

                            objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, USER_ID, CInt(DocumentReviewDR("DOC_NO")), ALERT_DESC, DOC_VERSION, ALERT_TYPE)


                        End If
                        objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, CInt(DocumentReviewDR("DOC_NO")))

                        ' A failed execution returns from the method, so later review rows are
                        ' left for the next run.
                        If objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = RecordStatus.TRANSACTION_FAILED Then
                            ObjEventLog.WriteEntry("Error occured while executing the pending transactions", EventLogEntryType.Error)
                            Return
                        End If
                    End If
                Next
            Next
        End If
    End Sub


End Module
