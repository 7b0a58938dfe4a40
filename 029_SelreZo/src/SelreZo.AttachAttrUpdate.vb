' Moves an element's attachment connectors to match its first shape, using matrices stored in the
' "IPROSteelC_Attachments" attribute set. Each attribute value holds sixteen semicolon-separated
' numbers that form a matrix. For each entry, element 14 of that matrix is rewritten twice: once
' for a bottom connector, offset by the shape's Z, and once for a top connector, from the shape's
' Z plus its length. Each connector is found by a name built from the entry's index. An error
' while building or applying the matrices skips only that entry.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.Win32
Imports IPROMain.CommandLine
Imports CX_ICAOCommon
Imports ICAOCommon.UnitUtils.ICUnitTypeSet
Imports ICAOCommon.UnitUtils.ICUnit
Imports IPROContainerC
Imports System.Math
Imports interop.ICApiIronCAD
Imports IPROMain.Utils
Imports ICAOCommon
Imports System.Windows.Forms

Partial Public Class SelreZo

#Region "Variables"

#End Region

#Region "Private Methods"

    Private Sub UpdateAttachPointsReadingAttr(ByVal cIZConnMgr As interop.ICApiIronCAD.IZConnectorMgr)
        Dim cIZAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim cICObj As Object
        Dim dHeight As Double
        Dim dWidth As Double
        Dim dLength As Double
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim cIZAttr As interop.ICApiIronCAD.IZAttribute
        Dim doubleArray As Double()
        Dim sAttachString As [String]
        Dim attachArray As String()
        Dim j As Integer
        Dim cIMath As interop.ICApiIronCAD.IZMathUtility
        Dim oMat As interop.ICApiIronCAD.ZMathMatrix
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dPZ As Object
        Dim dAZ As Object
        Dim pIndex As Integer
        Dim i As Integer
        Dim tempArray As Char()


        Try
            ' An exception here is swallowed, so cIZAttrSet stays Nothing and no connector is
            ' touched.
            cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROSteelC_Attachments")

        Catch Ex As Exception
        End Try

        If cIZAttrSet IsNot Nothing Then
            ' Only the first shape in m_cIShapeList supplies the size and position, which the two
            ' calls return through ByRef variables.
            cICObj = m_cIShapeList(0)
            GetSizeBox(cICObj, dHeight, dWidth, dLength)
            GetShapePosition(cICObj, X, Y, Z)

            ' The attribute set is indexed from 1, and i also forms connector names such as "(B1)"
            ' and "(T1)".
            For i = 1 To cIZAttrSet.Count

                Debug.Print(cIZAttrSet.Item(i).AttributeName)
                cIZAttr = cIZAttrSet.Item(i)

                ' Upper bound 15 gives sixteen elements, one per matrix value.
                doubleArray = New Double(15) {}

                sAttachString = cIZAttr.AttributeValue
                tempArray = New Char(0) {}

                tempArray(0) = CChar(";")

                attachArray = sAttachString.Split(tempArray)
                j = 0
                While j < 16
                    ' Val yields 0 for non-numeric text, and an entry with fewer than sixteen
                    ' parts throws here, outside the inner Try.
                    doubleArray(j) = Val(attachArray(j))
                    j += 1
                End While
                Try

                    cIMath = DirectCast(m_cIZElement.Application, interop.ICApiIronCAD.IZMathUtility)
                    oMat = cIMath.CreateMathMatrix(doubleArray)
                    oMat.GetTranslation(dX, dY, dZ)

                    ' For example, a stored Z of 2 and a shape Z that converts to 10 inches gives
                    ' 12.
                    dPZ = dZ + ConvertFromPageUnitToUnit(m_objShapePart.page, Z, UnitUtils.ICUnit.UNIT_INCHES)
                    ' For example, if Z plus length converts to 30 inches and the stored Z is 2,
                    ' the result is 28.
                    dAZ = ConvertFromPageUnitToUnit(m_objShapePart.page, Z + dLength, UnitUtils.ICUnit.UNIT_INCHES) - dZ

                    doubleArray(14) = dPZ
                    oMat = cIMath.CreateMathMatrix(doubleArray)
                    pIndex = GetConnectorIndexByName(m_cIZElement, "IPROSteels_N (B" & i & ")")
                    ' A negative index means no connector has that name, so it is left as is.
                    If pIndex >= 0 Then
                        cIZConnMgr.SetConnectorTransformByIndex(pIndex, oMat)
                    End If

                    ' The other fifteen values are unchanged, so the top matrix differs from the
                    ' bottom one only here.
                    doubleArray(14) = dAZ

                    oMat = cIMath.CreateMathMatrix(doubleArray)
                    pIndex = GetConnectorIndexByName(m_cIZElement, "IPROSteels_N (T" & i & ")")

                    If pIndex >= 0 Then
                        cIZConnMgr.SetConnectorTransformByIndex(pIndex, oMat)
                    End If

                Catch Ex1 As Exception
                End Try
            Next
        End If
    End Sub

#End Region
End Class
