Imports interop.ICApiIronCAD

''' <summary>The connector placement with a constraint that 006 (IPROInsert) calls when it inserts at matching connectors.</summary>
Partial Module SetConnector

    ''' <summary>Moves the slave so its connector iSlaveIdx meets the master's connector iMasterIdx; with
    ''' bApplyConstraint the pair is constrained as well.</summary>
    Public Function setConnectorPosition(ByVal cIZMasterElm As IZElement, ByVal cIZSlaveElm As IZElement, ByVal iMasterIdx As Integer, ByVal iSlaveIdx As Integer, ByVal bApplyConstraint As Boolean) As Boolean
        Dim bPlaced As Boolean = setConnectorPosition(cIZMasterElm, cIZSlaveElm, iMasterIdx, iSlaveIdx)
        If bPlaced And bApplyConstraint Then CreateConnectorConstraint(cIZMasterElm, cIZSlaveElm, iMasterIdx, iSlaveIdx)
        Return bPlaced
    End Function

    ''' <summary>Constrains the slave to the master's connector iMasterIdx, where it stays when the master moves.</summary>
    Public Sub CreateConnectorConstraint(ByVal cIZMasterElm As IZElement, ByVal cIZSlaveElm As IZElement, ByVal iMasterIdx As Integer, ByVal iSlaveIdx As Integer)
        Dim cMasterConnMgr As IZConnectorMgr = CType(cIZMasterElm, IZConnectorMgr)
        cMasterConnMgr.AttachToConnector(cMasterConnMgr.GetConnectorIdByIndex(iMasterIdx), cIZSlaveElm)
    End Sub

End Module
