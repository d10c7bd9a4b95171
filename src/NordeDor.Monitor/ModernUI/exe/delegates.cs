/*
 * Parameterless callback signatures for closing, returning a bool, or returning nothing.
 */
namespace NordeDor.Monitor.ModernUI.exe {
	public delegate void CloseFormDelegate();
	public delegate bool boolMethodDel();
	public delegate void voidMethodDel();
}
