' Collects helpers shared across the program. Some read values from the current user's registry to
' pick the UI culture and to find the application and NormeDir folders. Others are late-bound
' accessors that read or write the position, anchor and size-box variables of a shape object. Each
' shape helper takes item 1 of one component collection on the shape, so the shape must already
' carry that component. A tree search maps a shape object back to its node among nested child
' shapes, and a geometry function turns a chord and a radius into a ratio.
Imports DordaTra
Module Utils
    ''' <summary>
    ''' Reads the Language value and, when it is non-empty, makes it the UI culture of the calling
    ''' thread only. Other threads keep their own culture.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim strLanguage As String = ""
        Try
            Dim key As Microsoft.Win32.RegistryKey
            key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If Not key Is Nothing Then
                ' A missing value comes back as Nothing, which VB compares equal to "", so the
                ' culture is left unchanged.
                strLanguage = key.GetValue("Language")
                key.Close()
            End If

            If strLanguage <> "" Then
                ' Any failure, such as an unknown culture name, is swallowed by the empty Catch
                ' and leaves the previous culture in place.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLanguage)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns ApplDir as stored, or a fixed default folder ending in a backslash when the key or
    ''' value is missing or empty. Unlike setActiveLanguage it has no Try, so registry errors reach
    ''' the caller.
    ''' </summary>
    Public Function GetAppFolder() As String

        Dim strFolder As String = ""

        Dim key As Microsoft.Win32.RegistryKey
        key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If Not key Is Nothing Then
            strFolder = key.GetValue("ApplDir")
            key.Close()
        End If

        If strFolder = "" Then
            strFolder = "C:\IronPROXT\"
        End If

        Return strFolder
    End Function
    
    ''' <summary>
    ''' Resolves NormeDir the same way but falls back to GetAppFolder, so with neither value set the
    ''' result is the same fixed default.
    ''' </summary>
    Public Function GetNormeFolder() As String

        Dim strFolder As String = ""

        Dim key As Microsoft.Win32.RegistryKey
        key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If Not key Is Nothing Then
            strFolder = key.GetValue("NormeDir")
            key.Close()
        End If

        If strFolder = "" Then
            strFolder = GetAppFolder()
        End If

        Return strFolder
    End Function
    ''' <summary>
    ''' Writes X, Y, Z into the shape's position component. Because the shape is Object, a shape
    ''' without that component fails only at run time.
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim anchorComp As Object = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Mirror of SetShapePosition: reads the same three variables of the same component back
    ''' through the ByRef arguments.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim anchorComp As Object = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        X = anchorComp.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        Y = anchorComp.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        Z = anchorComp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value

    End Sub
    ''' <summary>
    ''' Same writes as SetShapePosition but on the anchor component, so anchor and position
    ''' coordinates are kept apart.
    ''' </summary>
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim anchorComp As Object = shape.Components(EyeShapeComponentTypes.triAnchor).Item(1)

        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub
    ''' <summary>
    ''' Writes RotX, RotY, RotZ and RotAngle on the anchor component; SetShapeRotation writes the
    ''' same four variables on the position component instead.
    ''' </summary>
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim anchorComp As Object = shape.Components(EyeShapeComponentTypes.triAnchor).Item(1)

        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim anchorComp As Object = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        anchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub
    ''' <summary>
    ''' Sets the three dimensions as plain values, then rewrites the fixed-point, display and
    ''' handle-link variables on every call, overwriting whatever the shape had before.
    ''' </summary>
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        Dim outcomp As Object = shape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

        outcomp.Variable(EyeSizeboxComponentVariables.triLength).Value = lung    'Local X - length
        outcomp.Variable(EyeSizeboxComponentVariables.triWidth).Value = Width       'Local Y - width
        outcomp.Variable(EyeSizeboxComponentVariables.triHeight).Value = alt 'Local Z - height

        outcomp.Variable(EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        outcomp.Variable(EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        outcomp.Variable(EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        outcomp.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = (EyeSizeboxDisplayTypes.triBoxOnly)
        outcomp.Variable(EyeSizeboxComponentVariables.triLinkHandles).Value = (EyeSizeboxLinkHandles.triLinkLengthToWidth)

    End Sub

    ''' <summary>
    ''' Depth-first search for the node whose InstanceShape is the very same object as pShape
    ''' (reference identity via Is, not equality). Group and compound nodes are searched as soon as
    ''' they are met, so the first match in 1-based collection order wins. Returns Nothing when
    ''' pChildShapes is Nothing or nothing matches.
    ''' </summary>
    Function XFormShapeToTreeShape(pChildShapes As Object, pShape As Object) As Object
        Dim indice As Int64
        Dim retChildShape As Object
        retChildShape = Nothing

        If (pChildShapes Is Nothing = False) Then
            For indice = 1 To pChildShapes.Count
                If pChildShapes.Item(indice).InstanceShape Is pShape Then
                    retChildShape = pChildShapes.Item(indice)
                    Exit For
                ElseIf retChildShape Is Nothing = False Then
                    Exit For
                Else
                    ' Only these two shape types are descended into, so a match nested under any
                    ' other type is not found.
                    If (pChildShapes.Item(indice).InstanceShape.Type = EyeShapeTypes.triGroupShape Or pChildShapes.Item(indice).InstanceShape.Type = EyeShapeTypes.triCompoundShape) Then
                        retChildShape = XFormShapeToTreeShape(pChildShapes.Item(indice).ChildShapes, pShape)

                        If retChildShape Is Nothing = False Then
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return retChildShape
    End Function
    ''' <summary>
    ''' Treats the two points as the ends of a chord of a circle with radius dRadius and returns the
    ''' sagitta divided by the chord length.
    ''' </summary>
    Function calcEllipticalRatioUsingRadius(ByVal dX0 As Double, ByVal dY0 As Double, ByVal dX1 As Double, ByVal dY1 As Double, ByVal dRadius As Double) As Double
        '____________________________________________________
        'Calcolo del rapporto tra asse maggiore e minore di un ellisse generata dalla variazione del raggio di una torica 
        ' avendo fissato punto di primo contatto e raggio;
        'NB: elaborazione valida nell'intorno del punto di mezzeria in cui conncidono l'asse minore dell'ellisse e il diametro
        '<pre>
        '       x               big2yon2                    small1xon2    
	    '	    |-------------|----------------------|----------------|
		  '	x0	            x1	                   xmed	            xc
	    '	o may < o	        y2	<y1	                 y2 < big		
	    '	    |			    |	                    |		
 	   '	    |			    |	                small2smallon2		
	'	  	    	            big2Radius				 
		'	    		    	                           small1Radius	
        '</pre>                                   small1Radius - small2Radius=big

        Dim big2yon2 As Double = dX1 - dX0
        Dim small1xon2 As Double = dY1 - dY0
        Dim big2Radius As Double

        ' Chord length between (dX0, dY0) and (dX1, dY1).
        big2Radius = Math.Sqrt((big2yon2 ^ 2) + (small1xon2 ^ 2)) 'lunghezza della corda
        ' Distance from the circle centre to the chord midpoint. A chord longer than twice the
        ' radius makes the argument negative, so Math.Sqrt gives NaN and so does the result.
        Dim small2smallon2 As Double = Math.Sqrt((dRadius ^ 2) - (big2Radius / 2) ^ 2)
        ' Sagitta: height of the arc above the chord.
        Dim small1Radius As Double = dRadius - small2smallon2
        ' Example: points (0,0) and (6,8) with radius 13 give chord 10, centre distance sqrt(169 -
        ' 25) = 12, sagitta 1 and ratio 0.1. Coincident points give 0/0, which is NaN.
        Return small1Radius / big2Radius 'asse minore su maggiore

    End Function

    ''' <summary>
    ''' Each non-empty string becomes the expression of its dimension, unlocking that variable first
    ''' so the assignment is taken. An empty string leaves that dimension's expression untouched.
    ''' </summary>
    Public Sub SetShapeExpressionSizebox(ByVal Shape As Object, ByVal strX As String, ByVal strY As String, ByVal strZ As String)


        Dim outcomp As Object = Shape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

        If strX <> "" Then

            outcomp.Variable(EyeSizeboxComponentVariables.triLength).Lock = False
            outcomp.Variable(EyeSizeboxComponentVariables.triLength).Expression = strX

        End If
        If strY <> "" Then
            outcomp.Variable(EyeSizeboxComponentVariables.triWidth).Lock = False
            outcomp.Variable(EyeSizeboxComponentVariables.triWidth).Expression = strY
        End If
        If strZ <> "" Then
            outcomp.Variable(EyeSizeboxComponentVariables.triHeight).Lock = False
            outcomp.Variable(EyeSizeboxComponentVariables.triHeight).Expression = strZ
        End If

        ' All three are relocked whatever was passed, so even untouched dimensions end up locked.
        outcomp.Variable(EyeSizeboxComponentVariables.triLength).Lock = True
        outcomp.Variable(EyeSizeboxComponentVariables.triWidth).Lock = True
        outcomp.Variable(EyeSizeboxComponentVariables.triHeight).Lock = True

    End Sub


    ''' <summary>
    ''' Reads the current width value, the local Y set by InitializeSizebox.
    ''' </summary>
    Public Function GetSizeBoxWidth(ByVal IShape As Object) As Double

        Dim outcomp As Object = IShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

        GetSizeBoxWidth = outcomp.Variable(EyeSizeboxComponentVariables.triWidth).Value
    End Function
    ''' <summary>
    ''' Reads the current height value, the local Z set by InitializeSizebox.
    ''' </summary>
    Public Function GetSizeBoxHeight(ByVal IShape As Object) As Double

        Dim outcomp As Object = IShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

        GetSizeBoxHeight = outcomp.Variable(EyeSizeboxComponentVariables.triHeight).Value
    End Function

End Module
