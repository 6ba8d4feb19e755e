Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports Autodesk.AutoCAD.ApplicationServices.Core

''' <summary>The drawing a test works on: a fresh database, typed answers, and what the stand-in shows.</summary>
Public Module Drawing
    ''' <summary>Starts a new empty drawing and queues the answers for the prompts to come.</summary>
    Public Function NewDrawing(ParamArray answers As String()) As Database
        Host.ClearInput()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Host.Execute("NEW")
        Host.Feed(answers)
        Return doc.Database
    End Function

    ''' <summary>Appends the entities to model space and returns their handles, as a user selects them.</summary>
    Public Function Add(db As Database, ParamArray ents As Entity()) As String
        Dim names As New List(Of String)
        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each e In ents
                ms.AppendEntity(e)
                tr.AddNewlyCreatedDBObject(e, True)
                names.Add(e.Handle.ToString())
            Next
            tr.Commit()
        End Using
        Return String.Join(" ", names)
    End Function

    ''' <summary>The model-space entities of a type.</summary>
    Public Function All(Of T As Entity)(db As Database) As List(Of T)
        Dim res As New List(Of T)
        Using tr = db.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                If e IsNot Nothing Then res.Add(e)
            Next
        End Using
        Return res
    End Function

    ''' <summary>A polyline through the points (x, y pairs).</summary>
    Public Function Poly(closed As Boolean, ParamArray xy As Double()) As Polyline
        Dim p As New Polyline()
        For i = 0 To xy.Length - 1 Step 2
            p.AddVertexAt(i \ 2, New Point2d(xy(i), xy(i + 1)), 0, 0, 0)
        Next
        p.Closed = closed
        Return p
    End Function

    ''' <summary>Runs body and returns what the host printed meanwhile.</summary>
    Public Function Said(body As Action) As String
        Dim w As New IO.StringWriter, was = Host.Output
        Host.Output = w
        Try
            body()
        Finally
            Host.Output = was
        End Try
        Return w.ToString()
    End Function

    ''' <summary>Runs body, then puts the file back as it was found (or removes it when there was none).</summary>
    Public Sub KeepFile(file As String, body As Action)
        Dim keep As Byte() = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            body()
        Finally
            If keep Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, keep)
        End Try
    End Sub

    ''' <summary>Runs body where the decimal separator is a comma (de-DE), then puts the culture back.</summary>
    Public Sub WithCommaDecimals(body As Action)
        Dim was = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            body()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = was
        End Try
    End Sub
End Module
