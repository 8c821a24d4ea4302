using System;
using System.Runtime.Serialization;

namespace Bytescout.XLS
{
	/// <summary>
	/// Represents errors that occur when reading documents or working with private methods 
	/// </summary>
	[Serializable]
	public class XLSException : Exception
	{
		/// <summary>
		/// Initializes a new instance of the <strong>XLSException</strong> class.
		/// </summary>
		public XLSException()
		{
		}
		/// <summary>
		/// Initializes a new instance of the <strong>XLSException</strong> class with a specified error message.
		/// </summary>
		/// <param name="message">The message that describes the error</param>
		public XLSException(string message)
			: base(message)
		{
		}
		/// <summary>
		/// Initializes a new instance of the <strong>XLSException</strong> class with a specified error message and a reference to the inner exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">The message that describes the error</param>
		/// <param name="inner">The exception that is the cause of the current exception. If the innerException parameter is not a null reference, the current exception is raised in a catch block that handles the inner exception.</param>
		public XLSException(string message, Exception inner)
			: base(message, inner)
		{
		}
		/// <summary>
		/// Initializes a new instance of the XLSException class with serialized data.
		/// </summary>
		/// <param name="SerializationInfo">The <see cref="System.Runtime.Serialization.SerializationInfo">SerializationInfo</see> that holds the serialized object data about the exception being thrown.</param>
		/// <param name="StreamingContext">The <see cref="System.Runtime.Serialization.StreamingContext">StreamingContext</see> that contains contextual information about the source or destination.</param>
		protected
		 XLSException(SerializationInfo SerializationInfo, StreamingContext StreamingContext) :
		base(SerializationInfo, StreamingContext)
		{
		}
	}
	/// <summary>
	/// Represents errors that occur when formulas are calculated
	/// </summary>
	[Serializable]
	public class XLSFormulaException : XLSException
	{
		/// <summary>
		/// Parameterless form leaves the message to the base exception default; only the reference,
		/// parsing and function subclasses supply their own fixed text.
		/// </summary>
		public XLSFormulaException()
		{
		}
		/// <summary>
		/// Passes the message through unchanged, so catch blocks for XLSException also receive
		/// every formula error.
		/// </summary>
		public XLSFormulaException(string message) : base(message)
		{
		}
		/// <summary>
		/// Keeps the causing exception as InnerException so a formula failure can still be traced
		/// to the read or parse error beneath it.
		/// </summary>
		public XLSFormulaException(string message, Exception inner) : base(message, inner)
		{
		}
		/// <summary>
		/// Serialization constructor required because the class is marked Serializable; without it,
		/// deserializing this type across a remoting or domain boundary throws.
		/// </summary>
		protected
		 XLSFormulaException(SerializationInfo SerializationInfo, StreamingContext StreamingContext) :
		base(SerializationInfo, StreamingContext)
		{
		}
	}
	/// <summary>
	/// Represents errors that occur when formulas are calculated and there is a invalid reference in the formula
	/// </summary>
	[Serializable]
	public class XLSReferenceException : XLSFormulaException
	{
		/// <summary>
		/// Default message used when a formula being calculated refers to a cell that cannot be
		/// resolved.
		/// </summary>
		public XLSReferenceException()
			: base("Illegal cell reference")
		{
		}
		/// <summary>
		/// Caller-supplied message replaces the default illegal reference text entirely.
		/// </summary>
		public XLSReferenceException(string message)
			: base(message)
		{
		}
		public XLSReferenceException(string message, Exception inner)
			: base(message, inner)
		{
		}
		/// <summary>
		/// Serialization constructor kept protected so only the runtime and derived types call it.
		/// </summary>
		protected
			XLSReferenceException(SerializationInfo SerializationInfo, StreamingContext StreamingContext) :
		base(SerializationInfo, StreamingContext)
		{
		}
	}
	/// <summary>
	/// Represents errors that occur when formulas are parsed
	/// </summary>
	[Serializable]
	public class FormulaReferenceException : XLSFormulaException
	{
		/// <summary>
		/// Default text marks the failure as a parse-time reference problem, unlike
		/// XLSReferenceException which is raised during calculation.
		/// </summary>
		public FormulaReferenceException()
			: base("Formula parsing error (illegal cell reference)")
		{
		}
		public FormulaReferenceException(string message)
			: base(message)
		{
		}
		public FormulaReferenceException(string message, Exception inner)
			: base(message, inner)
		{
		}
		/// <summary>
		/// Needed for the Serializable attribute to round-trip this type.
		/// </summary>
		protected
			FormulaReferenceException(SerializationInfo SerializationInfo, StreamingContext StreamingContext) :
		base(SerializationInfo, StreamingContext)
		{
		}
	}
	/// <summary>
	/// Represents errors that occur when formulas are parsed and there is a unsupported functional operator in the formula
	/// </summary>
	[Serializable]
	public class BuiltInFuncException : XLSFormulaException
	{
		/// <summary>
		/// Default message for a formula that names a function the library cannot handle.
		/// </summary>
		public BuiltInFuncException()
			: base("Function is not supported")
		{
		}
		public BuiltInFuncException(string message)
			: base(message)
		{
		}
		public BuiltInFuncException(string message, Exception inner)
			: base(message, inner)
		{
		}
		/// <summary>
		/// Serialization constructor; removing it breaks deserialization of this exception type.
		/// </summary>
		protected BuiltInFuncException(SerializationInfo SerializationInfo, StreamingContext StreamingContext)
			:
		base(SerializationInfo, StreamingContext)
		{
		}
	}
	/// <summary>
	/// Represents errors that occur when Open XML spreadsheet are parsed
	/// </summary>
	[Serializable]
	public class OpenXMLParserException : XLSException
	{
		/// <summary>
		/// Initializes a new instance of the <strong>OpenXMLParserException</strong> class.
		/// </summary>
		public OpenXMLParserException()
		{
		}
		/// <summary>
		/// Initializes a new instance of the <strong>OpenXMLParserException</strong> class with a specified error message.
		/// </summary>
		/// <param name="message">The message that describes the error</param>
		public OpenXMLParserException(string message)
			: base(message)
		{
		}
		/// <summary>
		/// Initializes a new instance of the <strong>OpenXMLParserException</strong> class with a specified error message and a reference to the inner exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">The message that describes the error</param>
		/// <param name="inner">The exception that is the cause of the current exception. If the innerException parameter is not a null reference, the current exception is raised in a catch block that handles the inner exception.</param>
		public OpenXMLParserException(string message, Exception inner)
			: base(message, inner)
		{
		}
		/// <summary>
		/// Initializes a new instance of the OpenXMLParserException class with serialized data.
		/// </summary>
		/// <param name="SerializationInfo">The <see cref="System.Runtime.Serialization.SerializationInfo">SerializationInfo</see> that holds the serialized object data about the exception being thrown.</param>
		/// <param name="StreamingContext">The <see cref="System.Runtime.Serialization.StreamingContext">StreamingContext</see> that contains contextual information about the source or destination.</param>
		protected
		 OpenXMLParserException(SerializationInfo SerializationInfo, StreamingContext StreamingContext) :
		base(SerializationInfo, StreamingContext)
		{
		}
	}
}
