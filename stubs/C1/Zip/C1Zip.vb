' Stand-in for ComponentOne C1.C1Zip: 010 imports the namespace but uses none of its types, so it holds nothing
' but the namespace.
Namespace C1.C1Zip
    Friend Module C1ZipNamespace
    End Module
End Namespace
