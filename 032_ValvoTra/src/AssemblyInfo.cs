using System;

[assembly: System.CLSCompliant(true)]
// Die Editortests erreichen GlobalFile und die Steuerelemente der Formulare (internal).
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Editor.Tests")]
