#Region "Option Settings"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

#End Region

#Region "Namespace"
#End Region

Partial Public Class PERPAY

#Region "Class Variables"

#End Region

#Region "Structures/Class Definitions"

#End Region

End Class

#Region "closing statements"
#End Region
