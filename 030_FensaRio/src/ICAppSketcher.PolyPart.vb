' Builds a polygonal group part from a polyline and returns it. The part is added under the
' parent's first group component and placed at the polyline's Z position. An inner shape is then
' created through CreatePolyIShape. Both the part and the inner shape get a variable component
' tagged with the same identifier strings and the polyline key. Only the outer part also stores Z,
' height and per-element geometry. Texture is applied to the part, and both objects get a no-move
' behavior.
Imports DordaTra
Imports devDept.Eyeshot
Imports System.Runtime.InteropServices
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities

Imports IC = ICAOCommon
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Math

Partial Public Class ICAppSketcher

  Private Function CreatePolyPart(ByVal objParent As Object, _
                                ByVal cPoly As Polyline) As Object

    Dim objPart As Object = Nothing

    Try
      Dim objCompVertex As Object
      ' The new part is a shape in the first group component of the parent, so the parent must
      ' already have one.
      objPart = objParent.Components(EyeShapeComponentTypes.triGroup).Item(1).Shapes(EyeShapeTypes.triGroupShape).Add
      objPart.name = "Polygonal"

      'Into iShape
      Dim UU As New IC.UnitUtils
      Dim lUnits As Long = UU.GetPageLengthUnits(m_objICPage)

      ' Only Z is converted from m_iUnits into the page's length units for positioning; the height
      ' stored below stays in the polyline's own units.
      Dim dDistZ As Double = UU.ConvertUnits(m_objICPage, cPoly.ZPosition, m_iUnits, lUnits)

      Utils.SetShapePosition(objPart, 0, 0, dDistZ)

      Dim objIshape As Object = CreatePolyIShape(objPart, cPoly)

      'Compileing the variables

      If objPart.Components(EyeShapeComponentTypes.triVariable).Count Then
        objCompVertex = objPart.Components(EyeShapeComponentTypes.triVariable).Item(1)
      Else
        objCompVertex = objPart.Components(EyeShapeComponentTypes.triVariable).Add
      End If

      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "NorreLio"
      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "TalvaVel"
      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL"
      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cPoly.Key
      ' Numbers are stored as text with commas turned into dots, so a culture that formats 2,5
      ' still yields 2.5.
      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 12).Value = cPoly.ZPosition.ToString.Replace(",", ".")
      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 13).Value = cPoly.Height.ToString.Replace(",", ".")
      objCompVertex.Variable(EyeVariableComponentVariables.triNumber, 14).Value = cPoly.Elements.Count.ToString

      ' Element data starts at slot 15 and uses three slots per element; element 0 fills 15–17 and
      ' element 1 fills 18–20, so four elements end at slot 26.
      Dim iCount As Integer = 15
      Dim mPolyElement As PolyElement
      For index As Integer = 0 To cPoly.Elements.Count - 1
        mPolyElement = cPoly.Elements(index)
        objCompVertex.Variable(EyeVariableComponentVariables.triNumber, iCount + 0).Value = mPolyElement.PStart.X.ToString.Replace(",", ".") & " ; " & mPolyElement.PStart.Y.ToString.Replace(",", ".")

        objCompVertex.Variable(EyeVariableComponentVariables.triNumber, iCount + 1).Value = mPolyElement.PEnd.X.ToString.Replace(",", ".") & " ; " & mPolyElement.PEnd.Y.ToString.Replace(",", ".")

        ' The third slot packs three values as "ratio ; x ; y".
        objCompVertex.Variable(EyeVariableComponentVariables.triNumber, iCount + 2).Value = mPolyElement.EllipticalRatio.ToString.Replace(",", ".") & " ; " & mPolyElement.PThird.X.ToString.Replace(",", ".") & " ; " & mPolyElement.PThird.Y.ToString.Replace(",", ".")
        iCount = iCount + 3
      Next

      'Apply texture
      ApplyTextureToPart(objPart, cPoly.Texture, cPoly.Reflection)

      Dim objICompTex As Object
      ' Same reuse-or-add pattern as the variable component, so repeated calls don't stack
      ' behavior components.
      If objPart.Components(EyeShapeComponentTypes.triUIBehavior).Count Then
        objICompTex = objPart.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
      Else
        objICompTex = objPart.Components(EyeShapeComponentTypes.triUIBehavior).Add
      End If

      objICompTex.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove
      objPart.update()

    Catch ex As Exception
      ' On any failure an attached debugger breaks and the exception is passed on to the caller.
      If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
      Throw
    End Try

    ' Reached only when every step succeeded, because failures are rethrown above.
    Return objPart
  End Function

  Function CreatePolyIShape(ByVal objPart As Object, _
                       ByVal cPoly As Polyline) As Object

    Dim objICompVar As Object
    'Getting the polygon into the Ishape
    Dim objIPart As Object = CreatePolyShape(objPart, cPoly)

    objIPart.Name = "Polygonal"

    ' Unlike the outer part, components here are always added, not reused, and carry only the
    ' identifiers and key, with no geometry.
    objICompVar = objIPart.Components(EyeShapeComponentTypes.triVariable).Add
    objICompVar.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "NorreLio"
    objICompVar.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "TalvaVel"
    objICompVar.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL"
    objICompVar.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cPoly.Key

    Dim oBhv As Object = objIPart.Components(EyeShapeComponentTypes.triUIBehavior).Add
    oBhv.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

    ' Updates the outer part rather than the inner shape, after the inner shape's components are
    ' set.
    objPart.Update()

    Return objIPart

  End Function

End Class
