using System;

[assembly: System.CLSCompliant(true)]
