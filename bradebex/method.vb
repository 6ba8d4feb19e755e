' Measures how close two AutoCAD polylines come by comparing their vertices only, not points along
' their segments.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class method

    Friend Function FindMinDistanceBetweenPolylines(ByVal poly1 As Polyline, ByVal poly2 As Polyline) As Double
        ' Starting at Double.MaxValue means the first pair always replaces it; if either polyline
        ' has no vertices, MaxValue is returned.
        Dim minDistance As Double = Double.MaxValue

        ' Every vertex pair is tested; e.g. (0,0,0),(10,0,0) against (3,4,0) gives 5 and about
        ' 8.06, returning 5.
        For i As Integer = 0 To poly1.NumberOfVertices - 1
            Dim point1 As Point3d = poly1.GetPoint3dAt(i)
            For j As Integer = 0 To poly2.NumberOfVertices - 1
                Dim point2 As Point3d = poly2.GetPoint3dAt(j)
                Dim distance As Double = point1.DistanceTo(point2)
                If distance < minDistance Then
                    minDistance = distance
                End If
            Next
        Next

        Return minDistance
    End Function
End Class
