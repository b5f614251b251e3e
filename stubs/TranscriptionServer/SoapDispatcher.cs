// Part of the stand-in for the transcription server: the SOAP side of a node.
// It reads the operations of 005's generated proxy (RPC/encoded, [SoapRpcMethod]) and serves each one
// with the method of the same name and parameters on TranscriptionService, so that the request and the
// response are (de)serialized exactly as the proxy writes and reads them.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

namespace TranscriptionServer
{
    /// <summary>A SOAP fault with the code and description that the client's ExceptionUtil reads from the detail.</summary>
    public class SoapFault : Exception
    {
        public readonly string Code;
        public SoapFault(int code, string description) : base(description) { Code = code.ToString(); }
        public SoapFault(string code, string description) : base(description) { Code = code; }
    }

    public class SoapDispatcher
    {
        const string SoapEnv = "http://schemas.xmlsoap.org/soap/envelope/";
        const string SoapEnc = "http://schemas.xmlsoap.org/soap/encoding/";
        const string TypesNs = "http://com.test/types/TranscriptionEndpoint";

        public class Operation
        {
            public string Name;
            public MethodInfo Target;
            public XmlSerializer Request, Response;
        }

        readonly Dictionary<string, Operation> operations = new Dictionary<string, Operation>();

        public SoapDispatcher(Type proxy, Type service)
        {
            SoapReflectionImporter importer = new SoapReflectionImporter();
            importer.IncludeTypes(proxy);
            List<Operation> ops = new List<Operation>();
            List<XmlMapping> mappings = new List<XmlMapping>();
            foreach (MethodInfo m in proxy.GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly))
            {
                SoapRpcMethodAttribute rpc = (SoapRpcMethodAttribute)Attribute.GetCustomAttribute(m, typeof(SoapRpcMethodAttribute));
                if (rpc == null) continue;
                ParameterInfo[] ps = m.GetParameters();
                MethodInfo target = service.GetMethod(m.Name, ps.Select(p => p.ParameterType).ToArray());
                // A proxy operation with no TranscriptionService method of the same name,
                // parameter types and return type is left out here. A call to it then gets a
                // Client fault from ReadRequest. The server that the generated proxy describes
                // answers every operation of that proxy.
                if (target == null || target.ReturnType != m.ReturnType) continue;

                XmlReflectionMember[] inMembers = ps.Select(p => new XmlReflectionMember {
                    MemberName = p.Name, MemberType = p.ParameterType, SoapAttributes = new SoapAttributes(p) }).ToArray();
                XmlReflectionMember[] outMembers = m.ReturnType == typeof(void) ? new XmlReflectionMember[0] : new[] {
                    new XmlReflectionMember { MemberName = m.Name + "Result", MemberType = m.ReturnType, IsReturnValue = true,
                        SoapAttributes = new SoapAttributes(m.ReturnTypeCustomAttributes) } };
                mappings.Add(importer.ImportMembersMapping(m.Name, rpc.RequestNamespace, inMembers, true, true));
                mappings.Add(importer.ImportMembersMapping(m.Name + "Response", rpc.ResponseNamespace, outMembers, true, true));
                ops.Add(new Operation { Name = m.Name, Target = target });
            }
            // One serializer assembly for all; the keys tell apart operations of the same parameter types.
            for (int i = 0; i < mappings.Count; i++) mappings[i].SetKey(ops[i / 2].Name + (i % 2 == 0 ? ":Request" : ":Response"));
            XmlSerializer[] serializers = XmlSerializer.FromMappings(mappings.ToArray());
            for (int i = 0; i < ops.Count; i++)
            {
                ops[i].Request = serializers[2 * i];
                ops[i].Response = serializers[2 * i + 1];
                operations[ops[i].Name] = ops[i];
            }
        }

        public int Count { get { return operations.Count; } }

        /// <summary>Reads the envelope up to the RPC element and returns its operation and arguments.</summary>
        public Operation ReadRequest(Stream body, out object[] args)
        {
            XmlReader r = XmlReader.Create(body, new XmlReaderSettings { IgnoreWhitespace = true, DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null });
            r.MoveToContent();
            r.ReadStartElement("Envelope", SoapEnv);
            r.MoveToContent();
            if (r.IsStartElement("Header", SoapEnv)) r.Skip();
            r.ReadStartElement("Body", SoapEnv);
            r.MoveToContent();
            Operation op;
            if (!operations.TryGetValue(r.LocalName, out op))
                throw new SoapFault("Client", "Operation " + r.LocalName + " is not answered by this server");
            args = (object[])op.Request.Deserialize(r);
            return op;
        }

        static XmlWriter StartEnvelope(Stream output)
        {
            XmlWriter w = XmlWriter.Create(output, new XmlWriterSettings { Encoding = new UTF8Encoding(false) });
            w.WriteStartDocument();
            w.WriteStartElement("soap", "Envelope", SoapEnv);
            w.WriteAttributeString("xmlns", "soapenc", null, SoapEnc);
            w.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
            w.WriteAttributeString("xmlns", "xsd", null, "http://www.w3.org/2001/XMLSchema");
            w.WriteAttributeString("xmlns", "types", null, TypesNs);
            w.WriteStartElement("soap", "Body", SoapEnv);
            return w;
        }

        static void EndEnvelope(XmlWriter w)
        {
            w.WriteEndElement();
            w.WriteEndElement();
            w.WriteEndDocument();
            w.Flush();
        }

        public void WriteResponse(Operation op, object result, Stream output)
        {
            XmlWriter w = StartEnvelope(output);
            w.WriteAttributeString("soap", "encodingStyle", SoapEnv, SoapEnc);
            op.Response.Serialize(w, op.Target.ReturnType == typeof(void) ? new object[0] : new object[] { result });
            EndEnvelope(w);
        }

        /// <summary>Writes a fault whose detail holds one element with code and description, as the client reads it.</summary>
        public static void WriteFault(SoapFault fault, Stream output)
        {
            XmlWriter w = StartEnvelope(output);
            w.WriteStartElement("soap", "Fault", SoapEnv);
            w.WriteElementString("faultcode", fault.Code == "Client" ? "soap:Client" : "soap:Server");
            w.WriteElementString("faultstring", fault.Message);
            w.WriteStartElement("detail");
            w.WriteStartElement("types", "CodedException", TypesNs);
            w.WriteElementString("code", fault.Code);
            w.WriteElementString("description", fault.Message);
            w.WriteEndElement();
            w.WriteEndElement();
            w.WriteEndElement();
            EndEnvelope(w);
        }
    }
}
