Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WSFOLIOfn

    ''' <summary>
    ''' Handler type for the completion event of an asynchronous newAccount call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")> _
    Public Delegate Sub newAccountCompletedEventHandler(ByVal sender As Object, ByVal e As newAccountCompletedEventArgs)

    ''' <summary>
    ''' Same signature shape as newAccountCompletedEventHandler; handlers receive the sender and a
    ''' newFolioCompletedEventArgs for the finished newFolio call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")> _
    Public Delegate Sub newFolioCompletedEventHandler(ByVal sender As Object, ByVal e As newFolioCompletedEventArgs)

    ''' <summary>
    ''' Counterpart for asynchronous newMember calls, taking newMemberCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")> _
    Public Delegate Sub newMemberCompletedEventHandler(ByVal sender As Object, ByVal e As newMemberCompletedEventArgs)

    ''' <summary>
    ''' XmlSerializer writes these members by name, so renaming a member changes what is sent and
    ''' accepted; the integer values matter only inside .NET.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")> _
    Public Enum orderIntention

        BUY_TO_OPEN = 0

        SELL_TO_CLOSE = 1

        SELL_ALL = 2
    End Enum

    ''' <summary>
    ''' Deserializing a reply whose text matches no member name fails, so any new state the service
    ''' starts returning needs a member here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")> _
    Public Enum orderStateType

        ''' <summary>
        ''' Brackets only escape the VB keyword; the value on the wire is NEW.
        ''' </summary>
        [NEW] = 0

        PENDING = 1

        LIVE = 2

        COMPLETE = 3

        CANCELED = 4

        REJECTED = 5

        ''' <summary>
        ''' Sent as ERROR, the same way as NEW.
        ''' </summary>
        [ERROR] = 6
    End Enum

    ''' <summary>
    ''' Serialized by name like the other enums, so only DAY or GTC is sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")> _
    Public Enum orderTermType

        DAY = 0

        GTC = 1
    End Enum

    ''' <summary>
    ''' Handler for the completion of an asynchronous placeFolioOrder call; its outcome arrives in
    ''' placeFolioOrderCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")> _
    Public Delegate Sub placeFolioOrderCompletedEventHandler(ByVal sender As Object, ByVal e As placeFolioOrderCompletedEventArgs)

    ''' <summary>
    ''' Unlike the other three enums, this type is bound to a separate test XML namespace, so its
    ''' values are qualified differently in the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws-test")> _
    Public Enum taxLotClosingStrategy

        ''' <summary>
        ''' These lowercase names are sent exactly as spelled.
        ''' </summary>
        first_in_first_out = 0

        minimize_gain_or_maximize_loss = 1

        minimize_long_term_gain = 2

        minimize_short_term_gain = 3

        maximize_gain_or_minimize_loss = 4

        last_in_first_out = 5

        maximize_long_term_gain = 6

        maximize_short_term_gain = 7

        ''' <summary>
        ''' Values run 0 through 8 in declaration order; a new strategy must be added with the exact
        ''' spelling the service uses.
        ''' </summary>
        average_cost = 8
    End Enum
End Namespace
