<%@ WebService Language="C#" Class="Service1" %>
// Stand-in for the vendor's SOAP service, which can't be had here: the operations that
// cyvoDex.brasatia.Service1 calls, answered from the small data files in App_Data. Its sign-in
// checks look users up in App_Data/users.xml; its licence-time checks always refuse.
// Start: dotnet build stubs/brasatia-service/host/ServiceHost.csproj, then
// mono stubs/brasatia-service/bin/ServiceHost.exe http://127.0.0.1:8095/ stubs/brasatia-service
using System.Data;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;

[WebService(Namespace = "http://tempuri.org/")]
[WebServiceBinding(Name = "Service1Soap", Namespace = "http://tempuri.org/")]
public class Service1 : WebService
{
    public AuthHeader AuthHeaderValue;

    private string Data(string file)
    {
        return Server.MapPath("~/App_Data/" + file);
    }

    // The user's number, or 0 for an unknown company, user or password.
    private double UserNumber(short companyID, string userName, string password)
    {
        var users = new XmlDocument();
        users.Load(Data("users.xml"));
        foreach (XmlElement user in users.SelectNodes("/Users/User"))
        {
            if (user.GetAttribute("CompanyID") == companyID.ToString() && user.GetAttribute("UserName") == userName && user.GetAttribute("Password") == password)
                return double.Parse(user.GetAttribute("Number"));
        }
        return 0;
    }

    private DataSet Read(string file)
    {
        var ds = new DataSet();
        ds.ReadXml(Data(file));
        return ds;
    }

    [WebMethod]
    public double IsValidUserDVAT(short CompanyID, string AdminUserName, string AdminPassword)
    {
        return UserNumber(CompanyID, AdminUserName, AdminPassword);
    }

    [WebMethod]
    public double NewIsValidUser(short CompanyID, string AdminUserName, string AdminPassword, short Place)
    {
        return UserNumber(CompanyID, AdminUserName, AdminPassword);
    }

    [WebMethod]
    public DataSet getEventCalander()
    {
        return Read("EventCalander.xml");
    }

    [WebMethod]
    public DataSet getEventMaster()
    {
        return Read("EventMaster.xml");
    }

    [WebMethod]
    [SoapHeader("AuthHeaderValue")]
    public string GetCompanyDate(string company)
    {
        throw Refusal();
    }

    [WebMethod]
    [SoapHeader("AuthHeaderValue")]
    public string GetDateTime()
    {
        throw Refusal();
    }

    private SoapException Refusal()
    {
        string user = AuthHeaderValue == null ? "nobody" : AuthHeaderValue.UserName;
        return new SoapException("Licence time check refused for " + user, SoapException.ClientFaultCode);
    }
}

public class AuthHeader : SoapHeader
{
    public string UserName;
    public string Password;
}
