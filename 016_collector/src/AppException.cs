/*
 * Defines an exception type that carries only a message string.
 */
using System;

internal sealed class AppException : Exception
{
	public AppException(string message) : base(message)
	{
	}
}
