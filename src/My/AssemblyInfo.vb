' The tests reach the forms' controls to answer the dialogs by clicking their buttons.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("POSManageOrderModule.Tests")>
