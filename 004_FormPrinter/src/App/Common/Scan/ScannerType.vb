' Describes scanner setups as a closed set of 33 values carrying ids: Unknown (0), eight flatbed
' layouts (1–8) and 24 sheet-feed layouts (9–32). The shared Get properties return fixed groups of
' these values by general type, flip state, feed direction, paper orientation and document
' orientation, and build them anew on each call. The instance properties answer the reverse
' question by finding the first group that contains the value. Equality for the operators and for
' Contains and Except rests only on the single id field.
Imports FormPrinter.App.Common.Scan
Namespace App.Common.Scan
    Public Structure ScannerType

        ''' <summary>
        ''' Gibt alle Typen zurück, die von der Enumeration vorkommen können.
        ''' </summary>
        Public Shared ReadOnly Property AllTypes As IEnumerable(Of ScannerType)
            Get
                ' Concatenates Unknown, the eight flatbed values and the 24 sheet-feed values, 33
                ' in all, with the sheet feed ordered Front, Left, Rear, Right.
                Return GetByGeneralType(GeneralScannerType.Unknown).Concat(GetByGeneralType(GeneralScannerType.Flatbed)).Concat(GetByGeneralType(GeneralScannerType.SheetFeed))
            End Get
        End Property

        Public Shared ReadOnly Property GetById(id As Integer) As ScannerType
            Get
                ' Searches AllTypes for the id. An id outside 0–32 makes First throw
                ' InvalidOperationException rather than returning Unknown.
                Return AllTypes.First(Function(elem) elem.Id = id)
            End Get
        End Property

        ''' <summary>
        ''' Gibt die verschiedenen Scanner zurück, die in die Kategorie des <paramref name="generalType"/> gehören.
        ''' </summary>
        Public Shared ReadOnly Property GetByGeneralType(ByVal generalType As GeneralScannerType) As IEnumerable(Of ScannerType)
            Get
                ' The sheet feed is assembled from the four direction groups, which together cover
                ' ids 9–32 once each. An enum value not handled here throws ArgumentException.
                Select Case generalType
                    Case GeneralScannerType.Unknown
                        Return {ScannerType.Unknown}
                    Case GeneralScannerType.Flatbed
                        Return New ScannerType() {ScannerType.FlatbedBottomLeft, ScannerType.FlatbedBottomRight, ScannerType.FlatbedBottomLeftVertikal, ScannerType.FlatbedBottomRightVertikal, ScannerType.FlatbedTopLeft, ScannerType.FlatbedTopRight, ScannerType.FlatbedTopLeftVertikal, ScannerType.FlatbedTopRightVertikal}
                    Case GeneralScannerType.SheetFeed
                        Return GetSheetFeedByDirection(SheetFeedFeedDirection.Front).Concat(GetSheetFeedByDirection(SheetFeedFeedDirection.Left).Concat(GetSheetFeedByDirection(SheetFeedFeedDirection.Rear).Concat(GetSheetFeedByDirection(SheetFeedFeedDirection.Right))))
                    Case Else
                        Throw New ArgumentException("ungültiger State")
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Gibt alle Scanner zurück, die dem Wert beim Vorder- bzw. Rückseitenscannen <paramref name="state"/> entsprechen.
        ''' </summary>
        Public Shared ReadOnly Property GetSheetFeedByFlipState(ByVal state As SheetFeedFlipState) As IEnumerable(Of ScannerType)
            Get
                Select Case state
                    Case SheetFeedFlipState.Unknown
                        Return GetByGeneralType(GeneralScannerType.Unknown)
                    ' Flatbed values have no flip state, so they are grouped under Invalid and
                    ' FeedSheetFlipState reports Invalid for them.
                    Case SheetFeedFlipState.Invalid
                        Return GetByGeneralType(GeneralScannerType.Flatbed)
                    Case SheetFeedFlipState.FaceUp
                        ' FaceUp lists the twelve sheet-feed values without Flip: three positions
                        ' in each of four directions.
                        Return New ScannerType() {SheetFeedScannerLeft0, SheetFeedScannerLeft90,
                                                  SheetFeedScannerLeft180,
                                                  SheetFeedScannerLeft270,
                                                  SheetFeedScannerCenter0,
                                                  SheetFeedScannerCenter90,
                                                  SheetFeedScannerCenter180,
                                                  SheetFeedScannerCenter270,
                                                  SheetFeedScannerRight0,
                                                  SheetFeedScannerRight90,
                                                  SheetFeedScannerRight180,
                                                  SheetFeedScannerRight270}
                    Case SheetFeedFlipState.FaceDown
                        ' FaceDown is derived as every sheet-feed value not listed under FaceUp,
                        ' which leaves the twelve Flip values. A new sheet-feed value left out of
                        ' the FaceUp list therefore counts as face down.
                        Return GetByGeneralType(GeneralScannerType.SheetFeed).Except(GetSheetFeedByFlipState(SheetFeedFlipState.FaceUp))
                    Case Else
                        Throw New ArgumentException("ungültiger State")
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Gibt alle Scanner zurück, die die Papiere mit der Richtung <paramref name="direction"/> einziehen.
        ''' </summary>
        Public Shared ReadOnly Property GetSheetFeedByDirection(ByVal direction As SheetFeedFeedDirection) As IEnumerable(Of ScannerType)
            Get
                Select Case direction
                    Case SheetFeedFeedDirection.Invalid
                        ' Flatbed values fall under Invalid here too, and the Unknown group holds
                        ' only Unknown, so each value matches one direction group.
                        Return GetByGeneralType(GeneralScannerType.Flatbed)
                    Case SheetFeedFeedDirection.Unknown
                        Return GetByGeneralType(GeneralScannerType.Unknown)
                    Case SheetFeedFeedDirection.Front
                        ' Ids follow 9 + 6 × direction + 2 × position + flip, where direction is
                        ' Front 0, Left 1, Rear 2, Right 3, position is Left 0, Center 1, Right 2,
                        ' and flip is 1 for Flip values. For example, SheetFeedScannerCenter90 is
                        ' 9 + 6 + 2 + 0 = 17, and Front covers ids 9–14.
                        Return New ScannerType() {SheetFeedScannerLeft0, SheetFeedScannerLeftFlip0,
                                                  SheetFeedScannerCenter0, SheetFeedScannerCenterFlip0,
                                                  SheetFeedScannerRight0, SheetFeedScannerRightFlip0}
                    Case SheetFeedFeedDirection.Left
                        Return New ScannerType() {SheetFeedScannerLeft90, SheetFeedScannerLeftFlip90,
                                                  SheetFeedScannerCenter90, SheetFeedScannerCenterFlip90,
                                                  SheetFeedScannerRight90, SheetFeedScannerRightFlip90}
                    Case SheetFeedFeedDirection.Rear
                        Return New ScannerType() {SheetFeedScannerLeft180, SheetFeedScannerLeftFlip180,
                                                  SheetFeedScannerCenter180, SheetFeedScannerCenterFlip180,
                                                  SheetFeedScannerRight180, SheetFeedScannerRightFlip180}
                    Case SheetFeedFeedDirection.Right
                        Return New ScannerType() {SheetFeedScannerLeft270, SheetFeedScannerLeftFlip270,
                                                  SheetFeedScannerCenter270, SheetFeedScannerCenterFlip270,
                                                  SheetFeedScannerRight270, SheetFeedScannerRightFlip270}
                    Case Else
                        Throw New ArgumentException("ungültige Direction")
                End Select
            End Get
        End Property

        Public Shared ReadOnly Property GetByScanOrientation(ByVal orientation As ScanDocumentOrientation) As IEnumerable(Of ScannerType)
            Get
                Select Case orientation
                    Case ScanDocumentOrientation.Unknown
                        Return GetByGeneralType(GeneralScannerType.Unknown)
                    ' A left document pairs four flatbed layouts with the right sheet-feed group,
                    ' and Right mirrors this. Center holds only centred sheet-feed values, so no
                    ' flatbed value is ever Center.
                    Case ScanDocumentOrientation.Left
                        Return New ScannerType() {FlatbedBottomRight,
                                                 FlatbedBottomLeftVertikal,
                                                 FlatbedTopLeft,
                                                 FlatbedTopRightVertikal}.Concat(GetSheetFeedByOrientation(SheetFeedOrientation.Right))
                    Case ScanDocumentOrientation.Center
                        Return GetSheetFeedByOrientation(SheetFeedOrientation.Center)
                    Case ScanDocumentOrientation.Right
                        Return New ScannerType() {FlatbedBottomLeft,
                                                 FlatbedBottomRightVertikal,
                                                 FlatbedTopRight,
                                                 FlatbedTopLeftVertikal}.Concat(GetSheetFeedByOrientation(SheetFeedOrientation.Left))
                    Case Else
                        Throw New ArgumentException("ungültige Direction")
                End Select
            End Get
        End Property

        Public Shared ReadOnly Property GetSheetFeedByOrientation(ByVal orientation As SheetFeedOrientation) As IEnumerable(Of ScannerType)
            Get
                ' Groups the sheet-feed values by paper position regardless of direction and flip,
                ' eight values per position.
                Select Case orientation
                    Case SheetFeedOrientation.Invalid
                        Return GetByGeneralType(GeneralScannerType.Flatbed)
                    Case SheetFeedOrientation.Unknown
                        Return GetByGeneralType(GeneralScannerType.Unknown)
                    Case SheetFeedOrientation.Left
                        Return New ScannerType() {SheetFeedScannerLeft0, SheetFeedScannerLeftFlip0,
                                                  SheetFeedScannerLeft90, SheetFeedScannerLeftFlip90,
                                                  SheetFeedScannerLeft180, SheetFeedScannerLeftFlip180,
                                                  SheetFeedScannerLeft270, SheetFeedScannerLeftFlip270}
                    Case SheetFeedOrientation.Center
                        Return New ScannerType() {SheetFeedScannerCenter0, SheetFeedScannerCenterFlip0,
                                                  SheetFeedScannerCenter90, SheetFeedScannerCenterFlip90,
                                                  SheetFeedScannerCenter180, SheetFeedScannerCenterFlip180,
                                                  SheetFeedScannerCenter270, SheetFeedScannerCenterFlip270}
                    Case SheetFeedOrientation.Right
                        ' Right is what remains of the sheet feed after removing Left and Center:
                        ' the eight Right-named values, ids 13, 14, 19, 20, 25, 26, 31 and 32.
                        Return GetByGeneralType(GeneralScannerType.SheetFeed).Except(GetSheetFeedByOrientation(SheetFeedOrientation.Left)).Except(GetSheetFeedByOrientation(SheetFeedOrientation.Center))
                    Case Else
                        Throw New ArgumentException("ungültige Direction")
                End Select
            End Get
        End Property

#Region "Konstante Strukturen"
        'Flachbettscanner
        Public Shared Unknown As New ScannerType(0)
        Public Shared FlatbedBottomLeft As New ScannerType(1)
        Public Shared FlatbedBottomRight As New ScannerType(2)
        Public Shared FlatbedBottomLeftVertikal As New ScannerType(3)
        Public Shared FlatbedBottomRightVertikal As New ScannerType(4)
        Public Shared FlatbedTopLeft As New ScannerType(5)
        Public Shared FlatbedTopRight As New ScannerType(6)
        Public Shared FlatbedTopLeftVertikal As New ScannerType(7)
        Public Shared FlatbedTopRightVertikal As New ScannerType(8)

        ''' <summary>
        ''' Sheet-feed ids do not follow declaration order. For example, SheetFeedScannerLeft90 is
        ''' 15 while SheetFeedScannerCenter0 is 11, as given by the formula in
        ''' GetSheetFeedByDirection.
        ''' </summary>
        Public Shared SheetFeedScannerLeft0 As New ScannerType(9)
        Public Shared SheetFeedScannerLeftFlip0 As New ScannerType(10)
        Public Shared SheetFeedScannerLeft90 As New ScannerType(15)
        Public Shared SheetFeedScannerLeftFlip90 As New ScannerType(16)
        Public Shared SheetFeedScannerLeft180 As New ScannerType(21)
        Public Shared SheetFeedScannerLeftFlip180 As New ScannerType(22)
        Public Shared SheetFeedScannerLeft270 As New ScannerType(27)
        Public Shared SheetFeedScannerLeftFlip270 As New ScannerType(28)
        Public Shared SheetFeedScannerCenter0 As New ScannerType(11)
        Public Shared SheetFeedScannerCenterFlip0 As New ScannerType(12)
        Public Shared SheetFeedScannerCenter90 As New ScannerType(17)
        Public Shared SheetFeedScannerCenterFlip90 As New ScannerType(18)
        Public Shared SheetFeedScannerCenter180 As New ScannerType(23)
        Public Shared SheetFeedScannerCenterFlip180 As New ScannerType(24)
        Public Shared SheetFeedScannerCenter270 As New ScannerType(29)
        Public Shared SheetFeedScannerCenterFlip270 As New ScannerType(30)
        Public Shared SheetFeedScannerRight0 As New ScannerType(13)
        Public Shared SheetFeedScannerRightFlip0 As New ScannerType(14)
        Public Shared SheetFeedScannerRight90 As New ScannerType(19)
        Public Shared SheetFeedScannerRightFlip90 As New ScannerType(20)
        Public Shared SheetFeedScannerRight180 As New ScannerType(25)
        Public Shared SheetFeedScannerRightFlip180 As New ScannerType(26)
        Public Shared SheetFeedScannerRight270 As New ScannerType(31)
        Public Shared SheetFeedScannerRightFlip270 As New ScannerType(32)
#End Region

        ''' <summary>
        ''' This is the structure's only field, so a default-initialised ScannerType has id 0 and
        ''' compares equal to Unknown.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private ReadOnly _Id As Integer

        ''' <summary>
        ''' ID für den Scanner-Typ.
        ''' </summary>
        ''' <remarks>Support-ID</remarks>
        Public ReadOnly Property Id As Integer
            <System.Diagnostics.DebuggerStepThrough()>
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property ScanOrientation As ScanDocumentOrientation
            Get
                ' Tests Left, Center and Right in turn. Unknown (id 0) is in none of those groups
                ' and falls through to Unknown. Each test rebuilds a group and searches it
                ' linearly.
                If GetByScanOrientation(ScanDocumentOrientation.Left).Contains(Me) Then
                    Return ScanDocumentOrientation.Left
                ElseIf GetByScanOrientation(ScanDocumentOrientation.Center).Contains(Me) Then
                    Return ScanDocumentOrientation.Center
                ElseIf GetByScanOrientation(ScanDocumentOrientation.Right).Contains(Me) Then
                    Return ScanDocumentOrientation.Right
                End If
                Return ScanDocumentOrientation.Unknown
            End Get
        End Property

        ''' <summary>
        ''' Typ dieses Scanners.
        ''' </summary>
        Public ReadOnly Property GeneralType As GeneralScannerType
            Get
                ' Finds the first GeneralScannerType whose group contains this value. For example,
                ' SheetFeedScannerCenter90 (17) is absent from Unknown and Flatbed and is found
                ' under SheetFeed.
                Return FindMatchingCollection(GetType(GeneralScannerType), Function(state) GetByGeneralType(state))
            End Get
        End Property

        Public ReadOnly Property FeedSheetFlipState As SheetFeedFlipState
            Get
                ' Flatbed values resolve to Invalid, Unknown resolves to Unknown, and each
                ' sheet-feed value resolves to exactly one of FaceUp or FaceDown.
                Return FindMatchingCollection(GetType(SheetFeedFlipState), Function(state) GetSheetFeedByFlipState(state))
            End Get
        End Property

        Public ReadOnly Property FeedSheetDirection As SheetFeedFeedDirection
            Get
                Return FindMatchingCollection(GetType(SheetFeedFeedDirection), Function(state) GetSheetFeedByDirection(state))
            End Get
        End Property

        Public ReadOnly Property FeedSheetOrientation As SheetFeedOrientation
            Get
                Return FindMatchingCollection(GetType(SheetFeedOrientation), Function(state) GetSheetFeedByOrientation(state))
            End Get
        End Property

        Private Function FindMatchingCollection(ByVal enumtype As Type, ByVal collections As Func(Of Integer, IEnumerable(Of ScannerType))) As Integer
            ' Walks the enum members in Enum.GetValues order and returns the first whose group
            ' contains Me. A member that the group property does not handle throws from its Case
            ' Else before later members are tried, and a value with no match throws
            ' ArgumentException.
            For Each state In [Enum].GetValues(enumtype)
                Dim i = CInt(state)
                If collections(i).Contains(Me) Then
                    Return i
                End If
            Next
            Throw New ArgumentException("State konnte nicht bestimmt werden")
        End Function

        Private Sub New(ByVal id As Integer)
            ' Values can only be made through this constructor, apart from the structure's default
            ' value with id 0, so the ids in use are those of the shared fields.
            _Id = id
        End Sub

        Public Shared Operator =(ByVal a As ScannerType, ByVal b As ScannerType) As Boolean
            ' Two values are equal exactly when their ids match. This agrees with Contains and
            ' Except, which use the structure's field-wise Equals on the same single field.
            Return a.Id = b.Id
        End Operator

        Public Shared Operator <>(ByVal a As ScannerType, ByVal b As ScannerType) As Boolean
            Return Not a = b
        End Operator
    End Structure

End Namespace
