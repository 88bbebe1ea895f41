' Models a bill of materials as a tree of CBom nodes. A node with a product thickness, interlayer
' or gas id is a leaf, and any other node is a composite whose type and signature come from its
' children. signature recurses through the tree to build a comma-separated description, and errors
' rise to the outermost call, which stores the message in error_message.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Friend Class CBom
	
	Private m_id As Integer
	Private m_parent_bom_id As Integer
	Private m_product_thickness_id As Integer
	Private m_interlayer_id As Integer
	Private m_gas_id As Integer
	Private m_thickness As Single
	''' <summary>
	''' Stored as Short although the property exposes Integer, so setting a value outside the Short
	''' range fails with an overflow.
	''' </summary>
	Private m_coating_side As Short
	Private m_parent_bom As CBom
	''' <summary>
	''' Created in the constructor, so it is never Nothing, and keyed by child id followed by an
	''' underscore.
	''' </summary>
	Private m_children As Collection
	''' <summary>
	''' Written only by signature, and only when it is called with TopLevel True.
	''' </summary>
	Private m_error_message As String
	
	Public Property id() As Integer
		Get
			id = m_id
		End Get
		Set(ByVal Value As Integer)
			m_id = Value
		End Set
	End Property
	
	Public Property parent_bom_id() As Integer
		Get
			parent_bom_id = m_parent_bom_id
		End Get
		Set(ByVal Value As Integer)
			m_parent_bom_id = Value
		End Set
	End Property
	
	Public Property product_thickness_id() As Integer
		Get
			product_thickness_id = m_product_thickness_id
		End Get
		Set(ByVal Value As Integer)
			m_product_thickness_id = Value
		End Set
	End Property
	
	Public Property gas_id() As Integer
		Get
			gas_id = m_gas_id
		End Get
		Set(ByVal Value As Integer)
			m_gas_id = Value
		End Set
	End Property
	
	Public Property interlayer_id() As Integer
		Get
			interlayer_id = m_interlayer_id
		End Get
		Set(ByVal Value As Integer)
			m_interlayer_id = Value
		End Set
	End Property
	
	Public Property Thickness() As Single
		Get
			Thickness = m_thickness
		End Get
		Set(ByVal Value As Single)
			m_thickness = Value
		End Set
	End Property
	
	Public Property coating_side() As Integer
		Get
			coating_side = m_coating_side
		End Get
		Set(ByVal Value As Integer)
			m_coating_side = Value
		End Set
	End Property
	
	Public ReadOnly Property Children() As Collection
		Get
			Children = m_children
		End Get
	End Property
	
	Public ReadOnly Property error_message() As String
		Get
			error_message = m_error_message
		End Get
	End Property
	
	Public ReadOnly Property product_type() As String
		Get
			' The order of precedence is product thickness, interlayer, gas, then laminate, and
			' any nonzero id counts as set. Otherwise the first child with a type decides, so a
			' composite of fixed products reports "pt".
			product_type = ""
			If m_product_thickness_id Then
				product_type = "pt"
			ElseIf m_interlayer_id Then 
				product_type = "in"
			ElseIf m_gas_id Then 
				product_type = "ga"
			ElseIf IsLaminate Then 
				product_type = "la"
			Else
				Dim bom As CBom
				For	Each bom In m_children
					If bom.product_type <> "" Then
                        product_type = bom.product_type
						Exit Property
					End If
				Next bom
			End If
		End Get
	End Property
	
	
	
	
	''' <summary>
	''' Leaves give "pt&lt;id&gt;,cs&lt;side&gt;", "ga&lt;id&gt;,ca&lt;thickness&gt;" or
	''' "in&lt;id&gt;,it&lt;thickness&gt;", and composites join their children's signatures.
	''' Children are called with TopLevel False, so their errors travel up to the outermost call.
	''' </summary>
	Public ReadOnly Property signature(Optional ByVal TopLevel As Boolean = False) As String
		Get
			Dim bom As CBom
			Dim idx As Integer
            Dim gIdx As Integer
            Dim iIdx As Integer
            Dim pIdx As Integer
            ' Index 0 is unused, so each kind holds at most five children; a sixth raises an index
            ' error that the handler reports.
            Dim product(5) As String
            Dim gas(5) As String
            Dim interlayer(5) As String
			
			On Error GoTo err_handler
			
			signature = ""
			' Clears any earlier message so that a successful call leaves error_message empty.
			If TopLevel Then m_error_message = ""
			
			If m_product_thickness_id Then
                signature = "pt" & CStr(m_product_thickness_id) & _
                            ",cs" & CStr(m_coating_side)
            ElseIf m_gas_id Then
                If m_thickness > 0 Then
                    signature = "ga" & CStr(m_gas_id) & _
                                ",ca" & CStr(m_thickness)
                Else
                    Err.Raise(-1, "Signature", "Invalid cavity thickness")
                End If
            ElseIf m_interlayer_id Then
                If m_thickness > 0 Then
                    signature = "in" & CStr(m_interlayer_id) & _
                                ",it" & CStr(m_thickness)
                Else
                    Err.Raise(-1, "Signature", "Invalid interlayer thickness")
                End If
            Else
                ' Children are read in insertion order, and the n-th interlayer or gas becomes the
                ' separator after the n-th product.
                For Each bom In m_children
                    Select Case bom.product_type
                        Case "pt" '  fixed layer sig may contain multiple components
                            pIdx = pIdx + 1
                            product(pIdx) = bom.signature
                        Case "in" 'interlayer
                            iIdx = iIdx + 1
                            interlayer(iIdx) = bom.signature
                        Case "ga", "se" 'cavity / Spacer
                            gIdx = gIdx + 1
                            gas(gIdx) = bom.signature
                        Case "la"
                            pIdx = pIdx + 1
                            ' A laminate with one child is bracketed with its own coating side,
                            ' e.g. "(pt3,cs1),cs0".
                            If bom.Children.Count = 1 Then
                                product(pIdx) = "(" & bom.signature & "),cs" & CStr(bom.coating_side)
                            Else
                                product(pIdx) = bom.signature
                            End If
                        Case Else
                            Err.Raise(-1, "Signature", "Unknown Product")
                    End Select
                Next bom
                ' For example, pt3 with cs1, then ga2 with thickness 12, then pt5 with cs0 gives
                ' "pt3,cs1,ga2,ca12,pt5,cs0". Where an interlayer and a gas share an index, only
                ' the interlayer is written.
                For idx = 1 To pIdx - 1
                    signature = signature & product(idx) & ","
                    If interlayer(idx) <> "" Then
                        signature = signature & interlayer(idx) & ","
                    ElseIf gas(idx) <> "" Then
                        signature = signature & gas(idx) & ","
                    End If
                Next
                signature = signature & product(pIdx)
                ' Empty brackets, doubled commas, or a comma at either end show that a child
                ' signature or product was empty.
                If _
                     InStr(1, signature, "()") > 0 Or InStr(1, signature, ",,") > 0 Or _
                                                Left(signature, 1) = "," Or InStr(1, signature, "(,)") Or _
                                                                                    Right(signature, 1) = "," Then
                    Err.Raise(-1, "Signature", "Unknown Product")
                End If
            End If
			
			
            Exit Property
err_handler:
			' The outermost call keeps the message, and the signature it returns holds whatever
			' was built before the failure.
			If TopLevel Then '  Return error if top level
				m_error_message = Err.Description
			Else
                ' Re-raising passes the error to the caller's handler one level up the tree.
                Err.Raise(-1, "CBom.Signature", Err.Description)
			End If
		End Get
	End Property
	
	
	
	Public ReadOnly Property IsLaminate() As Boolean
		Get
			Dim bom As CBom
			If m_product_thickness_id = 0 Then
				If m_interlayer_id Then
					IsLaminate = True
				Else
					For	Each bom In m_children
						' A node counts as a laminate when any interlayer lies below it through
						' non-fixed nodes only.
						If bom.IsLaminate And Not bom.IsFixedProduct Then
							IsLaminate = True
						End If
					Next bom
				End If
			End If
		End Get
	End Property
	
	Public ReadOnly Property IsFixedProduct() As Boolean
		Get
			' Any nonzero product thickness id converts to True.
			IsFixedProduct = m_product_thickness_id
		End Get
	End Property
	
	Public Sub AddChild(ByRef bom As CBom)
		' Adding a second child with the same id makes Collection.Add raise an error, because keys
		' must be unique.
		m_children.Add(bom, CStr(bom.id) & "_")
	End Sub
	
	Private Sub Class_Initialize_Renamed()
		m_children = New Collection
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
