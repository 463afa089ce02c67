This is a marker file of a precompiled page. The page itself is ASP.op_appointmentlist_aspx in bin/App.dll.
