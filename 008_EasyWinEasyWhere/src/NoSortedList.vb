' Sorted list that also records the order in which keys were added, so Keys returns them in
' insertion order while lookups still use the sorted base. Add, Remove and Clear update both
' stores.
Imports System.Windows.Forms
Imports System.Collections

Public   Class   NoSortedList   :   Inherits   SortedList  
     
        Private   list   As   ArrayList 
     
        Public   Sub   New()  
                list   = New   ArrayList() 
        End   Sub
     
        Public   Overrides   Sub   Add(ByVal   key   As   Object,   ByVal   value   As   Object)  
                ' The base add runs first, so a duplicate key throws before it is recorded twice
                ' in list.
                MyBase.Add(key,   value) 
                list.Add(key) 
        End   Sub
     
        Public   Overrides   Sub   Clear()  
                MyBase.Clear() 
                list.Clear() 
        End   Sub
     
        Public   Overrides   Sub   Remove(ByVal   key   As   Object)  
                list.Remove(key) 
                MyBase.Remove(key) 
        End   Sub
     
        Public   Overrides   ReadOnly   Property   Keys()   As   System.Collections.ICollection 
                Get  
                        Return   list 
                End   Get  
        End   Property
End   Class 
