' Declares the client-side WCF contract for a remote request-reply service. Every operation takes
' string arguments and returns a string, except Queryvip, which returns a Boolean. A channel or
' generated client built on this interface turns each call into a SOAP message tagged with its
' Action and waits for the reply tagged with its ReplyAction. Most operations take a username and
' password as ordinary parameters, so these are serialized in the message body like any other
' argument. The interface holds no state and imposes no call order.
Option Strict On
Option Explicit On


Namespace ETservice
    
    ''' <summary>
    ''' Client endpoint configuration refers to the contract by this ConfigurationName, so renaming
    ''' it without editing the config leaves the endpoint unresolved when the channel is created.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ETservice.itermAPI")>  _
    Public Interface itermAPI
        
        ''' <summary>
        ''' The runtime matches messages by Action, so changing either string breaks the call even
        ''' if the method name stays the same. DoConnect takes no arguments.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/DoConnect", ReplyAction:="http://tempuri.org/itermAPI/DoConnectResponse")>  _
        Function DoConnect() As String
        
        ''' <summary>
        ''' DoCmd, DoCmdNoPn, Qpnr and XsF share one shape: a command string plus credentials.
        ''' Parameter names become element names in the request body, so renaming them changes the
        ''' wire format.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/DoCmd", ReplyAction:="http://tempuri.org/itermAPI/DoCmdResponse")>  _
        Function DoCmd(ByVal cmdstring As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/DoCmdNoPn", ReplyAction:="http://tempuri.org/itermAPI/DoCmdNoPnResponse")>  _
        Function DoCmdNoPn(ByVal cmdstring As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/Qpnr", ReplyAction:="http://tempuri.org/itermAPI/QpnrResponse")>  _
        Function Qpnr(ByVal cmdstring As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/XsF", ReplyAction:="http://tempuri.org/itermAPI/XsFResponse")>  _
        Function XsF(ByVal cmdstring As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/DoYunJia", ReplyAction:="http://tempuri.org/itermAPI/DoYunJiaResponse")>  _
        Function DoYunJia(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' smscount is the only non-string argument here and is serialized as an integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/ClientSendsms", ReplyAction:="http://tempuri.org/itermAPI/ClientSendsmsResponse")>  _
        Function ClientSendsms(ByVal username As String, ByVal password As String, ByVal tel As String, ByVal content As String, ByVal signname As String, ByVal smscount As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/QueryLeftsms", ReplyAction:="http://tempuri.org/itermAPI/QueryLeftsmsResponse")>  _
        Function QueryLeftsms(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Queryvip is the only operation returning Boolean, and like Fpnr and GetAllowTimes it
        ''' takes a username but no password.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/Queryvip", ReplyAction:="http://tempuri.org/itermAPI/QueryvipResponse")>  _
        Function Queryvip(ByVal username As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/Fpnr", ReplyAction:="http://tempuri.org/itermAPI/FpnrResponse")>  _
        Function Fpnr(ByVal oldpnr As String, ByVal newauthoffice As String, ByVal username As String) As String
        
        ''' <summary>
        ''' FpnrNew adds tktoffice and password to Fpnr's arguments and has its own Actions, so
        ''' callers choose one explicitly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/FpnrNew", ReplyAction:="http://tempuri.org/itermAPI/FpnrNewResponse")>  _
        Function FpnrNew(ByVal oldpnr As String, ByVal tktoffice As String, ByVal newauthoffice As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' GetPolicy carries no credentials, and flightdate is sent as text rather than as a date
        ''' type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/GetPolicy", ReplyAction:="http://tempuri.org/itermAPI/GetPolicyResponse")>  _
        Function GetPolicy(ByVal airway As String, ByVal routetype As String, ByVal depport As String, ByVal arrport As String, ByVal cabin As String, ByVal flightdate As String, ByVal flight As String, ByVal turnport As String) As String
        
        ''' <summary>
        ''' Etdz's fourteen parameters define the request. fareprice and farepricechd are Integers,
        ''' so fractional amounts cannot pass through this signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/Etdz", ReplyAction:="http://tempuri.org/itermAPI/EtdzResponse")>  _
        Function Etdz(ByVal username As String, ByVal password As String, ByVal Ttype As String, ByVal pnrno As String, ByVal Kpprovider As String, ByVal printer As String, ByVal paymode As String, ByVal dpay As String, ByVal pn As String, ByVal vipno As String, ByVal tourcode As String, ByVal agt As String, ByVal fareprice As Integer, ByVal farepricechd As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/GetAllowTimes", ReplyAction:="http://tempuri.org/itermAPI/GetAllowTimesResponse")>  _
        Function GetAllowTimes(ByVal username As String, ByVal aid As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/AutoTNInfo_update", ReplyAction:="http://tempuri.org/itermAPI/AutoTNInfo_updateResponse")>  _
        Function AutoTNInfo_update(ByVal username As String, ByVal password As String, ByVal configgroup As String, ByVal printer As String, ByVal controlconfig As String, ByVal endtnum As String, ByVal autoaddnum As String, ByVal printertype As String, ByVal allowtncount As Integer, ByVal alreadytncount As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/MyDetr", ReplyAction:="http://tempuri.org/itermAPI/MyDetrResponse")>  _
        Function MyDetr(ByVal username As String, ByVal password As String, ByVal tn As String) As String
        
        ''' <summary>
        ''' AutoRmk sends authlevel as a string after the credentials.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/itermAPI/AutoRmk", ReplyAction:="http://tempuri.org/itermAPI/AutoRmkResponse")>  _
        Function AutoRmk(ByVal pnrno As String, ByVal selfoffice As String, ByVal newoffice As String, ByVal username As String, ByVal password As String, ByVal authlevel As String) As String
    End Interface
End Namespace
