/*
 * Turns a SOAP fault into a typed exception and always throws. It reads the "code" and
 * "description" elements from the fault detail and maps known codes to specific exception types.
 * An unknown or missing code clears TransWrapper.PreferredUrl and throws a general Exception.
 * Every call logs whether the code was expected.
 */
using System;
using System.Web.Services.Protocols;
using System.Xml;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Util
{
	public class ExceptionUtil
	{

		public static void translateSoapException( SoapException exc )
		{
			bool unexpected = false;
			string code = "";
			string description = "";
			try
			{
				XmlDocument doc = new XmlDocument();
				doc.XmlResolver = null;
				// If the detail is null or cannot be parsed, the catch leaves code as "". The full
				// fault text then becomes the description, so the switch falls to default.
				doc.LoadXml( exc.Detail.InnerXml );

				XmlNodeList list = doc.GetElementsByTagName( "code" );
				// Only the last matching element's text is kept. With no match the value stays "".
				foreach( XmlNode node in list )
				{
					code = node.InnerText;
				}
				list = doc.GetElementsByTagName( "description" );
				foreach( XmlNode node in list )
				{
					description = node.InnerText;
				}
			}
			catch( Exception )
			{
				description = exc.ToString();
			}

			try
			{
				switch( code )
				{
					// Messages take the form "code-description", for example "200-..." for code
					// 200. Codes 200 and 201 are thrown without the SOAP exception attached as
					// inner exception.
					case "0" :		throw new ServerDisabledException( code + "-" + description, exc );
					case "200" :	throw new IdDoesNotExistException( code + "-" + description );
					case "201" :	throw new IdAlreadyExistsException( code + "-" + description );
					case "202" :	throw new NotEnoughInformationException( code + "-" + description,exc );
					case "203" :	throw new InvalidPermissionsException( code + "-" + description, exc );
					case "301" :	throw new UnauthenticatedException( code + "-" + description, exc );
					default :
						unexpected = true;
						TransWrapper.PreferredUrl = null;
						throw new System.Exception( "Unexpected exception code: " + code + "-" + description, exc );
				}
			}
			finally
			{
				// The finally runs while the exception is leaving, so the log entry is written
				// before the caller catches it.
				if( unexpected )
				{
					Log.logEvent( "Unexpected Exception" + exc.ToString() );
				}
				else
				{
					Log.logEvent( "Expected exception code: " + code );
				}
			}
		}
	}
}
