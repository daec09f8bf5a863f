Imports AddinExpress.MSO
Imports System.Runtime.CompilerServices

''' <summary>
'''  Add-in Express XLL Module
''' </summary>
Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule

#Region " Add-in Express XLL Module automatically generated code "
    'AddinExpress XLL Module code: DO NOT MODIFY OR REMOVE
#Region "  Excel parameter and function descriptors"
    ''' <summary>
    ''' Each field is declared WithEvents, so any method with a Handles clause naming one of these
    ''' fields is attached to whatever instance the field holds. Assigning a new object to a field
    ''' moves those handlers to the new object, and setting it to Nothing detaches them. Renaming a
    ''' field breaks every Handles clause and every other reference that uses the old name, so
    ''' rename it everywhere it appears in the class.
    ''' </summary>
    Friend WithEvents AdxExcelParameterDescriptor4 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' Function descriptor and parameter descriptor fields are interleaved in this list. A field's
    ''' declared type, ADXExcelFunctionDescriptor or ADXExcelParameterDescriptor, is the only thing
    ''' here that tells which kind of descriptor it holds; its position among its neighbours does
    ''' not.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor3 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    ''' <summary>
    ''' Every field in this region spells out the full AddinExpress.MSO type name, so these
    ''' declarations still compile if the Imports of that namespace at the top of the file is
    ''' removed.
    ''' </summary>
    Friend WithEvents AdxExcelParameterDescriptor5 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor6 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor4 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor7 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor8 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor9 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' The numeric suffixes do not follow declaration order: further down, function descriptor 19
    ''' comes before 10 and 11, and parameter descriptor 38 comes before 18. Find a descriptor by
    ''' searching for its full name rather than by counting entries.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor5 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor10 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor11 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor6 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor12 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor7 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor13 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor14 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor8 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    ''' <summary>
    ''' From here, four function descriptor fields are declared back to back with no parameter
    ''' descriptor between them. Adjacency in this list therefore does not show which parameters go
    ''' with which function.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor9 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor12 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor13 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    ''' <summary>
    ''' Friend access makes each descriptor reachable from any code in the same assembly, not only
    ''' from this class. Changing a field's type or name can therefore break callers outside this
    ''' file.
    ''' </summary>
    Friend WithEvents AdxExcelParameterDescriptor16 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor17 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor21 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor22 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor23 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor24 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' Each of these fields is Nothing until an object is assigned to it. Reading a member of a
    ''' descriptor before that assignment throws a NullReferenceException.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor14 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor25 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor26 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor15 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor27 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor28 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor16 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor29 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor30 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor31 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' Because the class is Partial, these names share one scope with every part of
    ''' XLLRandomNumbers. Declaring the same name again in any part is a compile error.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor17 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor32 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor33 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor34 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor19 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor38 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' Visual Basic turns each WithEvents declaration into a property wrapped around a hidden
    ''' backing field. Code that uses reflection to look up a field by this exact name finds the
    ''' property rather than a plain field.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor10 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor18 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor19 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor11 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor20 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor18 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor35 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor36 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor37 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' Assigning a new descriptor to a WithEvents field does not dispose the object it held before.
    ''' Handlers only move to the new object, and the old object stays alive while anything else
    ''' still refers to it.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor20 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor39 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor40 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor41 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor21 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor43 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelParameterDescriptor44 As AddinExpress.MSO.ADXExcelParameterDescriptor
    Friend WithEvents AdxExcelFunctionDescriptor22 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    Friend WithEvents AdxExcelParameterDescriptor42 As AddinExpress.MSO.ADXExcelParameterDescriptor
    ''' <summary>
    ''' A new descriptor added to this list should use the same Friend WithEvents form and full type
    ''' name as its neighbours. Only a WithEvents field can be named in a Handles clause.
    ''' </summary>
    Friend WithEvents AdxExcelFunctionDescriptor23 As AddinExpress.MSO.ADXExcelFunctionDescriptor
#End Region
#End Region

End Class
