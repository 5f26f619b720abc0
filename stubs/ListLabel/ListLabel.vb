Namespace combit.ListLabel23
End Namespace
