// Stand-in for the host's utility library namespace (MapWinUtility): the parts import it and call
// nothing from it. A part that imports it compiles this file into its own assembly.
namespace MapWinUtility { }
