Imports System.IO
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ScadaFileHelper
    ''' <summary>
    ''' Screen cache, emptied whenever EnableCache is set to False or ClearCache is called.
    ''' </summary>
    Private Shared _screenCache As New Dictionary(Of String, ScadaScreen)
    Private Shared _cacheEnabled As Boolean = False


    Private Shared _typeCache As New Dictionary(Of String, Type)
    ''' <summary>
    ''' Turning the cache off also discards every cached screen, so turning it back on starts with
    ''' an empty cache.
    ''' </summary>
    Public Shared Property EnableCache As Boolean
        Get
            Return _cacheEnabled
        End Get
        Set(value As Boolean)
            _cacheEnabled = value
            If Not value Then _screenCache.Clear()
        End Set
    End Property
    ''' <summary>
    ''' Writes compact JSON to a file named after the screen, creating the folder if needed and
    ''' overwriting any existing file. LoadScreen looks only in SharedGlobals.ScreensFolder, so a
    ''' screen saved to another folder is not found by name.
    ''' </summary>
    Public Shared Sub SaveScreen(screen As ScadaScreen, folder As String)
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)

        Dim filePath = Path.Combine(folder, screen.Name & ".json")
        File.WriteAllText(filePath, MakeScreenJson(screen).ToString(Formatting.None))
    End Sub

    ''' <summary>
    ''' When Objects is Nothing, the passed screen itself is given an empty list, so the output
    ''' always has an Objects array. Enums are stored by name and colors as HTML strings, matching
    ''' what LoadScreenFromJson parses.
    ''' </summary>
    Private Shared Function MakeScreenJson(screen As ScadaScreen) As JObject
        If screen.Objects Is Nothing Then screen.Objects = New List(Of GraphicObject)

        Dim jArr As New JArray
        For Each obj In screen.Objects
            jArr.Add(SerializeObject(obj))
        Next
        Return New JObject From {
             {"Name", screen.Name},
             {"Width", screen.Width},
             {"Height", screen.Height},
             {"BackgroundMode", screen.BackgroundMode.ToString()},
             {"BackgroundColor", ColorTranslator.ToHtml(screen.BackgroundColor)},
             {"GradientColor", ColorTranslator.ToHtml(screen.GradientColor)},
             {"GradientDir", screen.GradientDir.ToString()},
             {"BackgroundImagePath", screen.BackgroundImagePath},
             {"Objects", jArr}
         }
    End Function

    ''' <summary>
    ''' Base fields are written first and SaveExtra runs after them, so a subclass can add keys to
    ''' the same object or overwrite base ones. Groups recurse, so nesting of any depth is saved as
    ''' nested Children arrays.
    ''' </summary>
    Public Shared Function SerializeObject(obj As GraphicObject) As JObject
        Dim jo As New JObject From {
             {"ObjectType", obj.ObjectType},
             {"X", obj.X},
             {"Y", obj.Y},
             {"Width", obj.Width},
             {"Height", obj.Height},
             {"ZOrder", obj.ZOrder},
             {"ClickAction", obj.ClickAction.ToString()},
             {"ClickTargetScreen", obj.ClickTargetScreen}
         }

        obj.SaveExtra(jo)

        If TypeOf obj Is GroupObject Then
            Dim grp = DirectCast(obj, GroupObject)

            Dim children As New JArray
            For Each child In grp.Children
                Dim c As JObject = SerializeObject(child)
                ' Puts back the child's own X and Y in case its SaveExtra wrote over those keys.
                c("X") = child.X : c("Y") = child.Y
                children.Add(c)
            Next
            jo("Children") = children
        End If
        Return jo
    End Function

    ''' <summary>
    ''' A missing file yields a fresh empty ScadaScreen instead of an exception. Malformed JSON
    ''' still throws.
    ''' </summary>
    Public Shared Function LoadScreen(screenName As String) As ScadaScreen
        Dim filePath = Path.Combine(SharedGlobals.ScreensFolder, screenName & ".json")
        If Not File.Exists(filePath) Then
            Debug.WriteLine("Screen file missing: " & filePath)
            Return New ScadaScreen
        End If

        Return LoadScreenFromJson(JObject.Parse(File.ReadAllText(filePath)))
    End Function
    ''' <summary>
    ''' Header fields are parsed without a guard, so a missing or unknown enum name or a bad color
    ''' aborts the whole load. A failure in a single object is only logged, and that object is left
    ''' out.
    ''' </summary>
    Private Shared Function LoadScreenFromJson(root As JObject) As ScadaScreen
        Dim scr As New ScadaScreen With {.Objects = New List(Of GraphicObject)}

        scr.Name = root.Value(Of String)("Name")
        scr.Width = root.Value(Of Integer)("Width")
        scr.Height = root.Value(Of Integer)("Height")
        scr.BackgroundMode = [Enum].Parse(GetType(ScadaScreen.ScreenBackgroundMode), root.Value(Of String)("BackgroundMode"))
        scr.BackgroundColor = ColorTranslator.FromHtml(root.Value(Of String)("BackgroundColor"))
        scr.GradientColor = ColorTranslator.FromHtml(root.Value(Of String)("GradientColor"))
        scr.GradientDir = [Enum].Parse(GetType(ScadaScreen.GradientDirection), root.Value(Of String)("GradientDir"))
        scr.BackgroundImagePath = root.Value(Of String)("BackgroundImagePath")

        If root("Objects") IsNot Nothing Then
            Dim jArr = DirectCast(root("Objects"), JArray)

            ' Raises capacity once to the object count so adding the objects does not reallocate
            ' repeatedly.
            If scr.Objects.Capacity < jArr.Count Then scr.Objects.Capacity = jArr.Count

            For Each tok As JObject In jArr
                Try
                    scr.Objects.Add(LoadObject(tok))
                Catch ex As Exception
                    Debug.WriteLine($"Failed to load object: {ex.Message}")
                    ' Continue loading other objects
                End Try
            Next
        End If

        Return scr
    End Function
    ''' <summary>
    ''' An unknown ObjectType falls back to RectangleObject, so the object keeps its position and
    ''' size instead of being lost. Base fields are set before LoadExtra, so type-specific data such
    ''' as a circle's Radius is applied last.
    ''' </summary>
    Public Shared Function LoadObject(tok As JObject) As GraphicObject
        Dim typeName = tok.Value(Of String)("ObjectType")

        Dim obj As GraphicObject = ObjectFactory.Create(typeName)
        If obj Is Nothing Then
            obj = New RectangleObject()
            Debug.WriteLine($"Unknown object type: {typeName}, using RectangleObject")
        End If

        obj.X = tok.Value(Of Integer)("X")
        obj.Y = tok.Value(Of Integer)("Y")
        obj.Width = tok.Value(Of Integer)("Width")
        obj.Height = tok.Value(Of Integer)("Height")
        obj.ZOrder = tok.Value(Of Integer)("ZOrder")
        obj.ClickAction = [Enum].Parse(GetType(GraphicObject.ClickActionType), tok.Value(Of String)("ClickAction"))
        obj.ClickTargetScreen = tok.Value(Of String)("ClickTargetScreen")

        obj.LoadExtra(tok)

        If TypeOf obj Is GroupObject AndAlso tok("Children") IsNot Nothing Then
            Dim grp = DirectCast(obj, GroupObject)
            ' Drops any children the factory-created group already had, so the children in the
            ' file are the group's only content.
            grp.Children.Clear()
            Dim arr = DirectCast(tok("Children"), JArray)

            ' Pre-allocate capacity
            grp.Children.Capacity = arr.Count

            For Each c As JObject In arr
                Try
                    Dim child = LoadObject(c)
                    child.X = c.Value(Of Integer)("X")
                    child.Y = c.Value(Of Integer)("Y")
                    ' The back-link to the owning group is set only after the child and all its
                    ' descendants have loaded.
                    child.ParentGroup = grp
                    grp.Children.Add(child)
                Catch ex As Exception
                    Debug.WriteLine($"Failed to load child object: {ex.Message}")
                    ' Continue loading other children
                End Try
            Next
        End If

        Return obj
    End Function

    ''' <summary>
    ''' Produces the same compact JSON as a saved file, so LoadSnapshot can rebuild an equivalent
    ''' screen in memory.
    ''' </summary>
    Public Shared Function MakeSnapshot(screen As ScadaScreen) As String
        Return MakeScreenJson(screen).ToString(Formatting.None)
    End Function
    Public Shared Function LoadSnapshot(json As String) As ScadaScreen
        Return LoadScreenFromJson(JObject.Parse(json))
    End Function

    ''' <summary>
    ''' Makes a deep copy by round-tripping through JSON. Any property not written by MakeScreenJson
    ''' or by an object's SaveExtra comes back at its default value.
    ''' </summary>
    Private Shared Function CloneScreen(original As ScadaScreen) As ScadaScreen
        Return LoadSnapshot(MakeSnapshot(original))
    End Function

    Public Shared Sub ClearCache()
        _screenCache.Clear()
        _typeCache.Clear()
    End Sub
    ''' <summary>
    ''' Does nothing for blank or identical names, and throws if the source is missing or the target
    ''' already exists. The Name inside the JSON is rewritten to match the new file name, and the
    ''' new file is written before the old one is deleted, so a failed write leaves the original in
    ''' place.
    ''' </summary>
    Public Shared Sub RenameScreen(oldName As String, newName As String, folder As String)
        If String.IsNullOrWhiteSpace(oldName) OrElse
           String.IsNullOrWhiteSpace(newName) OrElse
           oldName = newName Then Exit Sub

        Dim oldPath = Path.Combine(folder, oldName & ".json")
        Dim newPath = Path.Combine(folder, newName & ".json")

        If Not File.Exists(oldPath) Then
            Throw New FileNotFoundException("Screen not found", oldPath)
        End If
        If File.Exists(newPath) Then
            Throw New IOException("Target screen already exists")
        End If

        Dim root = JObject.Parse(File.ReadAllText(oldPath))
        root("Name") = newName
        File.WriteAllText(newPath, root.ToString(Formatting.None))
        File.Delete(oldPath)
    End Sub

    ''' <summary>
    ''' Runs SaveScreen on a thread-pool thread. The screen should not be changed while it runs,
    ''' because serialization reads it and may assign its Objects list.
    ''' </summary>
    Public Shared Async Function SaveScreenAsync(screen As ScadaScreen, folder As String) As Task
        Await Task.Run(Sub() SaveScreen(screen, folder))
    End Function
End Class
