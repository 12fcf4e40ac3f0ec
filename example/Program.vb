' The example start: it does the part of the host application that loads the signature capture
' popup, and no more. It reads a SignatureRequest from the XML file named on the command line, shows
' the popup in the "ModalWindows" workspace and, when it closes, prints the SignatureResponse as XML.
Imports System.Xml.Serialization
Imports BackEnd
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.Infrastructure.Library.UI
Imports TALMEBEX.SignatureCaptureController
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities
Imports TALMEBEX.SignaturePadPromptController.Interface.Services

Public Module Program

    <STAThread()>
    Function Main(args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: mono SignatureCaptureExample.exe request.xml")
            Return 2
        End If
        Dim request As SignatureRequest
        Using reader As New IO.StreamReader(args(0))
            request = CType(New XmlSerializer(GetType(SignatureRequest)).Deserialize(reader), SignatureRequest)
        End Using

        Application.EnableVisualStyles()
        Dim workspace As New WindowWorkspace
        Dim view As SignatureCaptureView = BuildView(request, workspace)
        workspace.Show(view)

        If view.SignatureResponse Is Nothing Then
            Console.WriteLine("The popup closed without a signature response.")
        Else
            Dim serializer As New XmlSerializer(GetType(SignatureResponse))
            serializer.Serialize(Console.Out, view.SignatureResponse)
            Console.WriteLine()
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Does the host's part: a WorkItem with the back-end services and the workspace as
    ''' "ModalWindows", and the popup built through Composite UI for the request.
    ''' </summary>
    Public Function BuildView(request As SignatureRequest, workspace As WindowWorkspace) As SignatureCaptureView
        Dim workItem As New WorkItem
        Dim backEndServices As New BackEndServices
        workItem.Services.Add(Of ICodeService)(backEndServices)
        workItem.Services.Add(Of IErrorMessageService)(backEndServices)
        workItem.Services.Add(Of ISignaturePadPromptService)(backEndServices)
        workItem.Workspaces.Add("ModalWindows", workspace)

        Dim view As SignatureCaptureView = workItem.BuildNew(Of SignatureCaptureView)()
        view.SignatureRequest = request
        Return view
    End Function

End Module
