using System;
using com.sntl.licensing;
using Attribute = com.sntl.licensing.Attribute;

namespace comsntlExample
{
    /// <summary>
    /// Makes a licensing context for the contact server given as the argument, asks for the
    /// feature list and prints what the licensing runtime answers.
    /// </summary>
    class Program
    {
        static void Main(string[] args)
        {
            using (Attribute attribute = new Attribute())
            {
                attribute.set("contact_server", args.Length > 0 ? args[0] : "localhost");
                using (ApplicationContext context = new ApplicationContext(attribute))
                {
                    try
                    {
                        Console.WriteLine(context.getInfo("<sentinelScope/>", "<sentinelQuery query=\"featureInfo\" version=\"1.0\"/>"));
                    }
                    catch (LicensingException ex)
                    {
                        Console.WriteLine("status: " + ex.getStatusCode());
                        Console.WriteLine(ex.getMessage());
                    }
                }
            }
        }
    }
}
