' Contract that the presenter calls to fill the signature capture screen.
Imports TALMEBEX


Public Interface ISignatureCaptureView
    Sub BindData()
End Interface
