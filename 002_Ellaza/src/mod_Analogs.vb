''' <summary>
''' Declares a module that holds no members, fields or code.
''' </summary>
Module mod_Analogs


End Module
