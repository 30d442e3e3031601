Option Explicit On
Option Strict On

''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
' Interface:  INSCollection
'
' Purpose:    A very simple collection class which needs to 
'             be a lot simpler than vb6.
'
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
<System.Runtime.InteropServices.Guid("F0D40598-75B4-4529-926B-4CF07F04D19B")> _
Public Interface INSCollection

	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Property:   Count
	'
	' Purpose:    Returns the total number of elements
	'             in the collection.
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	ReadOnly Property Count() As Integer


	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Sub:        Add
	'
	' Purpose:    Add is a combination of the VB6
	'             Add and Item functions
	'
	' Comments:    It behaves as follows:
	'              * If the key exists, the new item will be returned in the set function
	'              Otherwise a new element is created
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Sub Add(ByVal oKey As Object, ByVal oValue As Object)

	''' <summary>
	''' Item and Remove each have an Integer and an Object overload. An Integer argument binds
	''' to the index form, so to use an Integer as a key, pass it through a variable typed As
	''' Object.
	''' </summary>
	Sub Clear()

	''' <summary>
	''' Contains takes a value, not a key. Use IndexOfKey to test for a key.
	''' </summary>
	Function Contains(ByVal oValue As Object) As Boolean


	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Property:  Item 
	'
	' Purpose:   Gets or Sets element at the specified index
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Default Overloads Property Item(ByVal nIndex As Integer) As Object


	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Property:  Item 
	'
	' Purpose:   Gets or Sets element with the specified key
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Default Overloads Property Item(ByVal oKey As Object) As Object


	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Property:  Key 
	'
	' Purpose:   Returns the key of element at the 
	'            specified index
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	ReadOnly Property Key(ByVal nIndex As Integer) As Object


	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Sub:        Remove 
	'
	' Purpose:    Removes the element at the given index
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'    Now have two functions to remove.  User is responsible for knowing which one he is calling.
	Sub Remove(ByVal nIndex As Integer)


	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Sub:        Remove 
	'
	' Purpose:    Removes the element with the given key
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'    Now have two functions to remove.  User is responsible for knowing which one he is calling.
	Sub Remove(ByVal oKey As Object)

	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Function:  IndexOfKey
	'
	' Purpose:   Returnsthe index of the keyed element
	'            if it exists
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Function IndexOfKey(ByVal oKey As Object) As Integer

	''' <summary>
	''' Values and Keys are non-generic ICollection, so elements come back as Object and need a
	''' cast under Option Strict On.
	''' </summary>
	ReadOnly Property Values() As ICollection
	ReadOnly Property Keys() As ICollection

End Interface
