using System.CodeDom.Compiler;

namespace NordeDor.Common
{
	/// <remarks/>
	[GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	public delegate void NordeDorLogCompletedEventHandler(object sender, NordeDorLogCompletedEventArgs e);
}
