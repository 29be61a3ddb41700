// Stand-in for dot.exe, the Graphviz program that the editor starts from its Sonstiges_Setup folder
// to draw the picture navigation (032 Bild -> Navigation: dot "graph.dot" -x Ln1000 -Tpdf -o "out.pdf"):
// Debian's dot (package graphviz) does the work, its output passed through.
static class Dot
{
	static int Main(string[] args)
	{
		return Unzip.Starten("dot", args);
	}
}
