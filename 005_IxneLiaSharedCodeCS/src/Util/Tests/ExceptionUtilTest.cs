/*
 * Checks that ExceptionUtil.translateSoapException turns a SoapException into a typed exception
 * chosen by a numeric code in its detail element. raiseException builds the detail tree and passes
 * it to the translator, so each test only names a code and the exception type it expects. A detail
 * element with no child element gives a plain Exception instead.
 */
using System;
using System.Xml;
using System.Web.Services.Protocols;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	///<summary>
	/// A test fixture
	///</summary>
	[TestFixture]
	public class ExceptionUtilTest {

        [TestFixtureSetUp] 
        public void TestFixtureSetUp()
        {
           
        } // testfixturesetup

        [SetUp]
        public void SetUp()
        {
        } // setup

        #region Exceptions
        /// <summary>
        /// Code 0 maps to ServerDisabledException; the tests below map 200 through 203 and 301 to
        /// their own types.
        /// </summary>
        [Test]
        [ExpectedException(typeof(ServerDisabledException))]
        public void Exception_0()
        {
            raiseException("0");

        }
        #endregion

        #region Exceptions from AssessmentMgtServices
        [Test]
        [ExpectedException(typeof(IdDoesNotExistException))]
        public void Exception_200()
        {
            raiseException("200");

        }

        [Test]
        [ExpectedException(typeof(IdAlreadyExistsException))]
        public void Exception_201()
        {
            raiseException("201");

        }

        [Test]
        [ExpectedException(typeof(NotEnoughInformationException))]
        public void Exception_202()
        {
            raiseException("202");

        }

        [Test]
        [ExpectedException(typeof(InvalidPermissionsException))]
        public void Exception_203()
        {
            raiseException("203");
        }

        [Test]
        [ExpectedException(typeof(UnauthenticatedException))]
        public void Exception_301()
        {
            raiseException("301");

        }
        #endregion

        [Test]
        [ExpectedException(typeof(Exception))]
        public void Exception_Null()
        {
            // we need a base xml document
            XmlDocument xmlDocument = new XmlDocument();
           
            // create a structured documenty
            XmlNode detailsNode = xmlDocument.CreateNode(
                XmlNodeType.Element,
                SoapException.DetailElementName.Name,
                SoapException.DetailElementName.Namespace);

            // The detail element is passed as created, with no child nodes appended.
            SoapException se = new SoapException("Fault occurred", 
                SoapException.ClientFaultCode, "actor", detailsNode); 

            // this should throw an exception
            // since it's missing the Exception tag
            ExceptionUtil.translateSoapException(se);
        
        }

        /// <summary>
        /// raiseException
        /// </summary>
        /// <param name="exceptionCode"></param>
        /// <returns></returns>
        public SoapException raiseException(string exceptionCode)
        {

            // first we need a base document to build off of
            XmlDocument xmlDocument = new XmlDocument();

            // The detail element uses SoapException's own detail name and namespace, the element a
            // SOAP fault carries its detail in.
            XmlNode detailsNode = xmlDocument.CreateNode(
                XmlNodeType.Element,
                SoapException.DetailElementName.Name,
                SoapException.DetailElementName.Namespace);
            
            // Two nested elements, each with fixed names and namespace, carry the code; this
            // nesting is what the translator reads.
            XmlNode exceptionNode = xmlDocument.CreateNode(
                XmlNodeType.Element,       
                "assInfo", "http://tempuri.org/");
           
            XmlNode exceptionDetailNode = xmlDocument.CreateNode(
                XmlNodeType.Element,
                "ass","http://tempuri.org/");

            // The code goes in a code element; the description text is not checked by any test.
            exceptionDetailNode.InnerXml = "<code>" + exceptionCode + "</code><description>Does not matter</description>";

            exceptionNode.AppendChild(exceptionDetailNode);                                    
            detailsNode.AppendChild(exceptionNode);

            // The fault itself is an ordinary client fault, so only the detail tree decides the
            // translated type.
            SoapException se = new SoapException("Fault occurred", 
                SoapException.ClientFaultCode, "actor", detailsNode);

            
            ExceptionUtil.translateSoapException(se);

            // Reached only when translation does not throw; every caller expects a throw, so the
            // return value is never used.
            return null;
        } // raiseException

	} // class
} // namespace
