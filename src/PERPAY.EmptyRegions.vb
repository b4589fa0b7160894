Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Class Variables"


#End Region

#Region "Structure/Class Definitions"

#End Region

End Class
