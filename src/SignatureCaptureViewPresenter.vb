' Supplies the signature capture view with data. It takes a code service and a translator by
' injection and exposes the active codes for signature reasons and for proof of identity. It also
' loads a signature pad prompt's text and ID into fields that the view reads back through
' properties. When the view is ready, it looks up the modal windows workspace and then binds the
' view's data with the mouse locked. The mouse is unlocked even if binding throws.
' GetSignaturePadPrompt must run before DisplayText or SPP_ID hold prompt values; until then they
' are Nothing and Guid.Empty.
#Region " Imports "
Option Explicit On
Option Strict On

Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SignaturePadPromptController.Interface.Services
Imports TALMEBEX.SignaturePadPromptController.Interface
Imports TALMEBEX.SignaturePadPromptController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.Infrastructure.Library.UI
Imports Microsoft.Practices.CompositeUI

#End Region

#Region " Signature Capture View Presenter  "

Public Class SignatureCaptureViewPresenter
    Inherits Presenter(Of ISignatureCaptureView)

#Region " Variables "

    Private _translator As IEntityTranslatorService
    Private _codeService As ICodeService
    Private _displayText As String
    Private _personList As String
    Private _reasonList As String
    Private _spp_id As Guid
    Private _myWorkSpace As WindowWorkspace

#End Region

#Region " Code Service "

    Public Sub New(<ServiceDependency()> ByVal service As ICodeService, <ServiceDependency()> ByVal translator As IEntityTranslatorService)
        _codeService = service
        _translator = translator
    End Sub

    Public ReadOnly Property SignatureReasonList() As ClientList(Of CodeController.Interface.BusinessEntities.cCode)
        Get
            Dim listSignCodes As ClientList(Of CodeController.Interface.BusinessEntities.cCode)

            ' Code list 90 is fetched with the True flag, and the filter below returns only the
            ' entries whose Status is "A".
            listSignCodes = _codeService.GetCodeList(90, True).cCodeList

            Dim RecordCriteria As Hashtable = New Hashtable
            RecordCriteria.Add("Status", "A")
            Return listSignCodes.FindIntheList(RecordCriteria)

        End Get
    End Property

    Public ReadOnly Property ProofOfIdentityList() As ClientList(Of CodeController.Interface.BusinessEntities.cCode)
        Get

            Dim listSignCodes As ClientList(Of CodeController.Interface.BusinessEntities.cCode)

            ' Same Status "A" filtering as SignatureReasonList, but over code list 110.
            listSignCodes = _codeService.GetCodeList(110, True).cCodeList

            Dim RecordCriteria As Hashtable = New Hashtable
            RecordCriteria.Add("Status", "A")
            Return listSignCodes.FindIntheList(RecordCriteria)


        End Get
    End Property

#End Region

#Region " Override Methods & Properties  "

    Public Overrides Sub OnViewReady()
        ' This runs before the Try, so MyWorkspace is set even when binding fails. If the
        ' workspace has another type, CType throws here, before the mouse is locked.
        _myWorkSpace = CType(WorkItem.Workspaces("ModalWindows"), WindowWorkspace)
        Try

            LockMouse()

            View.BindData()

        Catch ex As Exception

            ' Rethrowing keeps the original stack trace, and Finally still unlocks the mouse, but
            ' MyBase.OnViewReady is skipped.
            Throw

        Finally

            UnLockMouse()

        End Try
        MyBase.OnViewReady()
    End Sub

    Protected Overrides Sub CloseView()
        MyBase.CloseView()
    End Sub

    Private ReadOnly Property HeadOfHouseHold() As String
        Get
            Return "ClinicServices.HeadofHouseholdLabelToUse"
        End Get
    End Property

    Public ReadOnly Property DisplayText() As String
        Get
            Return _displayText
        End Get
    End Property

    Public ReadOnly Property SPP_ID() As Guid
        Get
            Return _spp_id
        End Get
    End Property

    Public ReadOnly Property MyWorkspace() As WindowWorkspace
        Get
            Return _myWorkSpace
        End Get
    End Property
    Public Sub GetSignaturePadPrompt(ByVal type As String, ByVal lang As String)
        Dim c As cSignaturePadPromptReadonly

        c = WorkItem.Services.Get(Of ISignaturePadPromptService)(True).GetSignaturePadPrompt(type, lang)

        If Not c Is Nothing Then
            _displayText = c.DisplayText
            _spp_id = c.ID
        Else
            _displayText = String.Empty
            _spp_id = Guid.Empty
        End If
    End Sub

    ''' <summary>
    ''' Callers should pair each LockTheMouse with UnlockTheMouse, as OnViewReady does through
    ''' Finally.
    ''' </summary>
    Public Sub LockTheMouse()
        LockMouse()
    End Sub

    Public Sub UnlockTheMouse()
        UnLockMouse()
    End Sub
#End Region

End Class

#End Region
