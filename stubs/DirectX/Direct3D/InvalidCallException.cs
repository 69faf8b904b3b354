// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Thrown when a call is given values that the graphics library cannot use.</summary>
	public class InvalidCallException : ApplicationException
	{
		public InvalidCallException() : base("Error in the application.")
		{
		}
	}
}
