' Contract for enabling or disabling BFPC interest controls on an evaluation panel.
Imports TALMEBEX.Infrastructure.Control

Namespace Handlers
Public Interface IHandleBFPC

	Sub DisableBFPCInterest(ByVal canShow As Boolean, ByVal pnlMain As Infrastructure.Control.EvaluationPanel)

End Interface
End Namespace
