' Clears rows from the simulator's OleDb tables through the shared connection con, and handles the
' configuration-mode edit and exit commands and one routing-policy lookup. The per-device reset
' and the full wipe both run plain SQL statements one at a time, and the full wipe hands the ACL,
' NAT and VPN tables to three helper subs. The edit and exit handlers read and rewrite the form's
' cmd_banner, kept in the form "[edit word word ...]", and set mode, prompt and cmd_status for the
' console. exit_findbanner moves the banner upward by searching earlier banners in txtconsole's
' RTF text. export_check follows a next-hop address through its interface group, that group's
' export policies and their terms to reach a True or False answer.
Imports System.Data.OleDb
Imports System.Linq
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    '    cmd_banner_backup declared for saving command banner value while traversing up the configuration
    '     this backup is used in edit subroutine

    Private Sub procto_removetablecontent_fordeletestatement1()


        Dim cmmd As Data.OleDb.OleDbCommand
        Dim ref As Integer
        ' ref is the device number returned by function_toretdevicenumber(system_device). It is
        ' concatenated into every statement as an integer, so each statement touches only rows
        ' whose key column equals that number.
        ref = function_toretdevicenumber(system_device)
        ' dev_used_ind selects the set of tables to reset: 1 clears routing, policy, protocol,
        ' IPv6, ACL and NAT rows, and 2 clears VLAN, PoE and spanning-tree rows. Any other value
        ' runs no statement here. Only _temp tables are touched; the _pmt tables keep their rows.
        If dev_used_ind = 1 Then


            ' Tables differ in their key column: most filter on dev_num, the IPv6, ACL and NAT
            ' tables on ref, and the VLAN and PoE detail tables on dev_ref. A new statement must
            ' use the column its table actually has.
            cmmd = New Data.OleDb.OleDbCommand("delete * from static_routes_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()


            ' Interface rows are kept and only their address and mask are set to 'UA', so the
            ' interfaces survive the reset while their addressing is cleared.
            cmmd = New Data.OleDb.OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            ' Unlike the interface rows above, the policy, group, neighbor and protocol rows from
            ' here on are removed outright.
            cmmd = New Data.OleDb.OleDbCommand("delete * from from_matchconditions_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            cmmd = New Data.OleDb.OleDbCommand("delete * from to_matchconditions_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from then_actions_temp
            cmmd = New Data.OleDb.OleDbCommand("delete  from then_actions_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from groups_temp
            cmmd = New Data.OleDb.OleDbCommand("delete * from gropus_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from neighbors_temp
            cmmd = New Data.OleDb.OleDbCommand("delete * from neighbors_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from area_temp
            cmmd = New Data.OleDb.OleDbCommand("delete * from area_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from ospf_interrfaces _temp
            cmmd = New Data.OleDb.OleDbCommand("delete * from OSPF_interfaces_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from ospf_neighbor_temp
            cmmd = New Data.OleDb.OleDbCommand("delete * from OSPF_neighbors_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from BGP_DETAILS
            cmmd = New Data.OleDb.OleDbCommand("delete * from BGP_details_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from BGP_NEGDETAILS_TEMP
            cmmd = New Data.OleDb.OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from MPLS_DET
            cmmd = New Data.OleDb.OleDbCommand("delete * from MPLS_det_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()
            'delete from Interface_Holdtime
            cmmd = New Data.OleDb.OleDbCommand("delete * from interface_holdtime_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from ipv6_info
            cmmd = New Data.OleDb.OleDbCommand("delete * from IPV6_Info_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from acl_temp
            cmmd = New Data.OleDb.OleDbCommand("delete * from ACL_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()
            'delete from acl filterin filterout
            cmmd = New Data.OleDb.OleDbCommand("delete * from ACLfilterinout_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()

            'delete from sourcenat pool and sourcenat
            cmmd = New Data.OleDb.OleDbCommand("delete * from sourcenatpool_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()
            cmmd = New Data.OleDb.OleDbCommand("delete * from sourcenat_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()
            'delete from destnat pool and destnat table
            cmmd = New Data.OleDb.OleDbCommand("delete * from destnatpool_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()
            cmmd = New Data.OleDb.OleDbCommand("delete * from destnat_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()
            'delete from static nat table

            cmmd = New Data.OleDb.OleDbCommand("delete * from staticnat_temp where ref=" & ref, con)
            cmmd.ExecuteNonQuery()

        ElseIf dev_used_ind = 2 Then


            '------------------------------------------------------------------------
            'update interface_details_temp table for interface details related field 
            cmmd = New Data.OleDb.OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            '-----------------------------------------------------------------------
            'delete vlan_details_temp table record 
            cmmd = New Data.OleDb.OleDbCommand("delete * from vlan_details_temp where dev_ref=" & ref, con)
            cmmd.ExecuteNonQuery()
            '-----------------------------------------------------------------------
            'delete vlan_intdet_temp table record 
            cmmd = New Data.OleDb.OleDbCommand("delete * from vlan_interfacedet_temp where dev_ref=" & ref, con)
            cmmd.ExecuteNonQuery()

            '--------------------------------------------------------------------------

            cmmd = New Data.OleDb.OleDbCommand("delete * from poe_details_temp where dev_ref=" & ref, con)
            cmmd.ExecuteNonQuery()

            ' PoE interface rows are reset in place rather than deleted: status true, max_power 0
            ' and priority 'UA'.
            cmmd = New Data.OleDb.OleDbCommand("update poe_intdetails_temp set int_satus=true, max_power=0, priority='UA' where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()
            '--------------------------------------------------------------------------
            'delete stp_int_det table record 
            cmmd = New Data.OleDb.OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            '-------------------------------------------------------------------------------
            'reset stp_details_temp table record 
            cmmd = New Data.OleDb.OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()
            '--------------------------------------------------------------------------
            'delete vstp_details_temp table record 
            cmmd = New Data.OleDb.OleDbCommand("delete * from vstp_details_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

            '--------------------------------------------------------------------
            ' delete vstp_interfac_dedtemp table record 
            cmmd = New Data.OleDb.OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & ref, con)
            cmmd.ExecuteNonQuery()

        End If
    End Sub

    ''' <summary>
    ''' Empties every _temp and _pmt table pair listed below for all devices, with no WHERE clause,
    ''' and also empties the login, device-model, PC-address and MAC-address tables. The ACL, NAT
    ''' and VPN tables are cleared through delete_acltableentries, delete_nattables and
    ''' delete_vpn_tables. Statements run one by one with no transaction and no error handling, so
    ''' an exception from any of them ends the sub and leaves the tables after it untouched.
    ''' interface_details_temp and interface_details_pmt are not in the list.
    ''' </summary>
    Private Sub delete_table_entry()


        Dim cmmd As Data.OleDb.OleDbCommand

        cmmd = New Data.OleDb.OleDbCommand("DELETE * from static_routes_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("DELETE * from static_routes_temp", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("DELETE * from from_matchconditions_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from from_matchconditions_pmt", con)
        cmmd.ExecuteNonQuery()


        cmmd = New Data.OleDb.OleDbCommand("DELETE * from to_matchconditions_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from to_matchconditions_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("DELETE * from then_actions_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from then_actions_pmt", con)
        cmmd.ExecuteNonQuery()

        'groups table
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from gropus_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from gropus_pmt", con)
        cmmd.ExecuteNonQuery()


        'neighbor table
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from neighbors_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from neighbors_pmt", con)
        cmmd.ExecuteNonQuery()

        'area table
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from area_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from area_pmt", con)
        cmmd.ExecuteNonQuery()

        'ospf interfaces
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from ospf_interfaces_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from ospf_interfaces_pmt", con)
        cmmd.ExecuteNonQuery()


        'ospf neighbor
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from ospf_neighbors_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("DELETE * from ospf_neighbors_pmt", con)
        cmmd.ExecuteNonQuery()

        ' userlogin_info and devmodel_info have no _temp/_pmt pair and are each emptied once.
        cmmd = New Data.OleDb.OleDbCommand("delete * from userlogin_info", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from devmodel_info", con)
        cmmd.ExecuteNonQuery()

        'vlan
        cmmd = New Data.OleDb.OleDbCommand("delete * from vlan_details_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from vlan_details_pmt", con)
        cmmd.ExecuteNonQuery()

        'vlan interfacedet

        cmmd = New Data.OleDb.OleDbCommand("delete * from vlan_interfacedet_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        cmmd.ExecuteNonQuery()

        'POE int det

        cmmd = New Data.OleDb.OleDbCommand("delete * from poe_intdetails_pmt", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from poe_intdetails_temp", con)
        cmmd.ExecuteNonQuery()

        'POE DEt
        cmmd = New Data.OleDb.OleDbCommand("delete * from poe_details_pmt", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from poe_details_temp", con)
        cmmd.ExecuteNonQuery()


        'STP details
        cmmd = New Data.OleDb.OleDbCommand("delete * from stp_details_temp", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from stp_details_pmt", con)
        cmmd.ExecuteNonQuery()

        'STP interfaec
        cmmd = New Data.OleDb.OleDbCommand("delete * from stp_interfacedet_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from stp_interfacedet_pmt", con)
        cmmd.ExecuteNonQuery()

        'VSTP DETAILS

        cmmd = New Data.OleDb.OleDbCommand("delete * from vstp_details_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from vstp_details_pmt", con)
        cmmd.ExecuteNonQuery()


        'VSTP INTERFACE DETAILS
        cmmd = New Data.OleDb.OleDbCommand("delete * from vstp_interfacedet_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        cmmd.ExecuteNonQuery()

        'BGP Details

        cmmd = New Data.OleDb.OleDbCommand("delete * from BGP_details_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from BGP_details_pmt", con)
        cmmd.ExecuteNonQuery()

        'BGP negdetails
        cmmd = New Data.OleDb.OleDbCommand("delete * from BGP_negdetails_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from BGP_negdetails_pmt", con)
        cmmd.ExecuteNonQuery()


        'Interface_holdtimr
        cmmd = New Data.OleDb.OleDbCommand("delete * from interface_holdtime_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmmd.ExecuteNonQuery()


        'MPLS details
        cmmd = New Data.OleDb.OleDbCommand("delete * from MPLS_det_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from MPLS_det_pmt", con)
        cmmd.ExecuteNonQuery()

        'ipv6

        cmmd = New Data.OleDb.OleDbCommand("delete * from IPV6_Info_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from IPV6_Info_pmt", con)
        cmmd.ExecuteNonQuery()


        'acl
        ' Deleting the content of Access-Control List and filterout filterin tables after running each operation
        delete_acltableentries()
        'nat
        'delete from NAT tbales
        delete_nattables()

        'dhcp

        cmmd = New Data.OleDb.OleDbCommand("delete * from DHCP_Details_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from DHCP_Details_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from DHCP_intDetails_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from DHCP_intDetails_pmt", con)
        cmmd.ExecuteNonQuery()

        'pc
        cmmd = New Data.OleDb.OleDbCommand("delete * from pcipv4prop", con)
        ' pcipv4prop and Router_macaddr are single tables, each emptied once, just before the VPN
        ' tables are cleared.
        cmmd.ExecuteNonQuery()
        'delete macaddress
        cmmd = New Data.OleDb.OleDbCommand("delete * from Router_macaddr", con)
        cmmd.ExecuteNonQuery()
        'vpn
        delete_vpn_tables()


    End Sub
    ''' <summary>
    ''' Empties the three address-book tables, the IKE and IPsec _temp/_pmt pairs and
    ''' host_inbound_services for all devices. delete_table_entry calls it as its last step.
    ''' </summary>
    Private Sub delete_vpn_tables()
        Dim cmmd As Data.OleDb.OleDbCommand
        'ad
        cmmd = New Data.OleDb.OleDbCommand("delete * from Address_Book", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from Address_Book_Address", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from Address_Book_AddressSet", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ike_proposal_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ike_proposal_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ike_policy_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ike_policy_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ike_gateway_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ike_gateway_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_policy_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_policy_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_proposal_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_proposal_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_vpntunnel_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_vpntunnel_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_policybasedvpn_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ipsec_policybasedvpn_pmt", con)
        cmmd.ExecuteNonQuery()

        ' host_inbound_services has no _pmt counterpart and is cleared once.
        cmmd = New Data.OleDb.OleDbCommand("delete * from host_inbound_services", con)
        cmmd.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Clears the ACL and filter-in/filter-out tables in both their _temp and _pmt forms for every
    ''' device. delete_table_entry calls it.
    ''' </summary>
    Private Sub delete_acltableentries()
        ' Deleting the content of Access-Control List and filterout filterin tables after running each operation
        Dim cmmd As Data.OleDb.OleDbCommand
        cmmd = New Data.OleDb.OleDbCommand("delete * from ACL_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ACL_pmt", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ACLfilterinout_pmt", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from ACLfilterinout_temp", con)
        cmmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Clears source NAT, source NAT pool, destination NAT, destination NAT pool and static NAT in
    ''' both their _temp and _pmt forms. The per-device deletion of the _temp side is in the
    ''' dev_used_ind = 1 branch above.
    ''' </summary>
    Private Sub delete_nattables()
        'nat
        ' delete all nat tables
        Dim cmmd As Data.OleDb.OleDbCommand
        cmmd = New Data.OleDb.OleDbCommand("delete * from sourcenat_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from sourcenat_pmt", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from sourcenatpool_pmt", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from sourcenatpool_temp", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from destnatpool_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from destnatpool_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from destnat_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from destnat_pmt", con)
        cmmd.ExecuteNonQuery()

        cmmd = New Data.OleDb.OleDbCommand("delete * from staticnat_temp", con)
        cmmd.ExecuteNonQuery()
        cmmd = New Data.OleDb.OleDbCommand("delete * from staticnat_pmt", con)
        cmmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Turns an edit command typed at the current level into a full path and tries to enter it.
    ''' Example: with cmd_banner "[edit protocols ospf]" and cmd_typed "edit area 0", the banner
    ''' words after "edit" give "protocols ospf" and the typed words after the first give "area 0".
    ''' The path checked is then "edit protocols ospf area 0".
    ''' </summary>
    Public Sub edit_check(ByVal cmd_typed As String)
        Dim str1, str2 As String
        Dim strar() As String
        Dim strarc() As String
        Dim inte As Integer

        str1 = ""
        str2 = ""
        cmd_response = ""

        ' cmd_banner must hold at least two characters, such as "[edit]". For a shorter string,
        ' stripping the first and last character passes a negative length to Left or Right, which
        ' throws.
        str1 = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
        str1 = Microsoft.VisualBasic.Right(str1, Len(str1) - 1)
        strar = Split(str1, " ")

        ' At top level the banner is "[edit]", so strar has one element and str2 stays empty. The
        ' typed path is then used alone: "edit interfaces" stays "edit interfaces".
        If UBound(strar) > 0 Then
            str2 = strar(1)
            For inte = 2 To UBound(strar)
                str2 = str2 & " " & strar(inte)
            Next
        End If

        strarc = Split(cmd_typed, " ")
        ' Only the first typed word is dropped, whatever it is. When the typed command has a
        ' single word, this block is skipped and that word itself is prefixed below.
        If UBound(strarc) > 0 Then
            If str2 <> "" Then

                cmd_typed = str2
                For inte = 1 To UBound(strarc)
                    cmd_typed = cmd_typed & " " & strarc(inte)
                Next
            Else

                cmd_typed = strarc(1)
                For inte = 2 To UBound(strarc)
                    cmd_typed = cmd_typed & " " & strarc(inte)
                Next
            End If
        End If

        cmd_typed = "edit " & cmd_typed

        ' mode is set to "cm" before the path check, whether or not the path turns out to be
        ' valid.
        mode = "cm"

        ' On success the banner is rebuilt from the non-empty entries of commands(0) through
        ' commands(9), in index order; an empty entry is skipped rather than ending the list. On
        ' failure cmd_banner stays as it was, unless up_config is set. In that case
        ' cmd_banner_backup is restored and the flag is cleared, so the restore happens once.
        If statementpath_check(cmd_typed) Then
            cmd_banner = "[edit"
            For inte = 0 To 9
                If commands(inte) <> "" Then
                    cmd_banner = cmd_banner & " " & commands(inte)
                End If
            Next
            cmd_banner = cmd_banner + "]"
        Else
            If up_config = True Then
                cmd_banner = cmd_banner_backup
                up_config = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds a banner above the given one by searching banners already printed to txtconsole. The
    ''' parameter shadows the form's cmd_banner field. The function returns the first match, or
    ''' "[edit]" when no banner is found.
    ''' </summary>
    Private Function exit_findbanner(ByVal cmd_banner As String) As String
        Dim rslt As String
        Dim str3, str1 As String
        Dim strar() As String
        Dim strar1() As String
        Dim x As String
        Dim rich_text As String
        Dim tol, inte As Integer

        rich_text = ""


        ' The brackets are stripped and the words split: strar(0) is "edit" and strar(1..UBound)
        ' are the path words, so UBound(strar) is the path depth. As in edit_check, the banner
        ' needs two or more characters.
        str3 = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
        str3 = Microsoft.VisualBasic.Right(str3, Len(str3) - 1)
        strar = Split(str3, " ")

        ' tol counts how many trailing words are dropped; each pass of the loop tries a candidate
        ' one level shorter than the last.
        tol = 1

        ' Trace for "[edit a b c]" (UBound 3): tol=1 tries "[edit a b]", tol=2 tries "[edit a]",
        ' and tol=3 tries "[edit]". At that last pass UBound-tol is 0, so "[edit]" is returned if
        ' nothing matched. The loop runs at least one pass and at most UBound(strar) passes;
        ' "[edit]" itself takes one pass and returns "[edit]".
        Do While 1
            str3 = "edit"

            For inte = 1 To UBound(strar) - tol
                str3 = str3 & " " & strar(inte)
            Next
            str3 = "[" & str3 & "]"
            ' The console's RTF is split on the \par control word, giving about one element per
            ' printed line. Lines are scanned from last to first, so a more recently printed
            ' banner is found before an older one.
            strar1 = Split(txtconsole.Rtf, "\par")

            For inte = UBound(strar1) To 0 Step -1
                rich_text = strar1(inte)

                ' Only the exact-match test uses the trimmed line. The bracket test below uses the
                ' raw element, so it fails for a line with leading spaces or RTF control text
                ' before the "[".
                rich_text = rich_text.Trim

                If str3 = rich_text Then
                    rslt = str3
                    Return rslt
                End If

                ' A bracketed line also matches when its inner text is contained in the
                ' candidate's inner text. Example: candidate "[edit a b]" and line "[edit a]" give
                ' x "edit a b" and str1 "edit a", InStr finds it, and "[edit a]" is returned. The
                ' test compares characters, not words, and a line "[edit]" fits every candidate.
                ' The most recently printed line that fits is therefore returned.
                If InStr(strar1(inte), "[") = 1 And InStrRev(strar1(inte), "]") = Len(strar1(inte)) Then
                    x = Microsoft.VisualBasic.Left(str3, Len(str3) - 1)
                    x = Microsoft.VisualBasic.Right(x, Len(x) - 1)
                    str1 = Microsoft.VisualBasic.Left(strar1(inte), Len(strar1(inte)) - 1)
                    str1 = Microsoft.VisualBasic.Right(str1, Len(str1) - 1)

                    If InStr(x, str1) <> 0 Then
                        rslt = strar1(inte)
                        Return rslt
                    End If

                End If

            Next
            ' When even "[edit]" is not found on the console, the top level is returned.
            If UBound(strar) - tol < 1 Then
                Return str3
            End If
            tol = tol + 1
        Loop
    End Function


    ''' <summary>
    ''' Handles exit and quit commands; the first word is not examined here. A single word either
    ''' leaves configuration mode at "[edit]" or moves the banner up through exit_findbanner. A
    ''' second word that is a prefix of "configuration-mode" leaves configuration mode from any
    ''' level, and anything else sets "Command Not Found".
    ''' </summary>
    Public Sub exit_quit_check(ByVal cmd_typed As String)

        Dim strar() As String

        strar = Split(cmd_typed, " ")
        If UBound(strar) = 0 Then

            ' Leaving configuration mode sets prompt to ">", mode to "om" and cli_prompt from
            ' user_host, and clears cmd_banner. cmd_status gets the uncommitted-change message
            ' only when config_modified is set; otherwise it is not written here.
            If cmd_banner = "[edit]" Then
                prompt = ">"
                mode = "om"
                If config_modified Then
                    cmd_status = "The configuration has been changed but not committed" & vbCrLf & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else

                cmd_banner = exit_findbanner(cmd_banner)

            End If

        ElseIf UBound(strar) = 1 Then
            ' InStr returns 1 when strar(1) is a prefix of "configuration-mode", so "exit conf"
            ' and "quit configuration-mode" both match. An empty second word, as from a trailing
            ' space in "exit ", also gives 1, because InStr with an empty search string returns
            ' the start position.
            If InStr("configuration-mode", strar(1)) = 1 Then
                cmd_typed = strar(0) & "configuration-mode"
                prompt = ">"
                mode = "om"
                If config_modified Then
                    cmd_status = "The configuration has been changed but not committed" & vbCrLf & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_status = "Command Not Found"
            End If
        Else
            ' Commands of three or more words, such as "exit configuration-mode now", end here.
            cmd_status = "Command Not Found"
        End If


    End Sub
    ''' <summary>
    ''' Decides from the _pmt tables whether device strNxtHopDev exports to the neighbour at
    ''' strNxtHopIP. The path runs from the device name to dev_num, then from the IP to its
    ''' interface group, to the group's export policies on that device, to each policy's terms, and
    ''' finally to the first term whose protocol conditions are all "rip". The result is True when
    ''' that term's first action is "accept" or it has none. It is False for "reject" or any other
    ''' action, when the interface, group or term lookup is empty, or when no term qualifies.
    ''' </summary>
    Public Function export_check(ByVal strNxtHopIP As String, ByVal strNxtHopDev As String) As Boolean

        Dim cmmd As Data.OleDb.OleDbCommand
        Dim rsettemp As OleDb.OleDbDataReader
        Dim ref As Integer
        cmmd = New Data.OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmmd.Parameters.AddWithValue("?", If(strNxtHopDev, ""))
        rsettemp = cmmd.ExecuteReader
        ' The result of Read is not checked, so strNxtHopDev must name a row in dev_names or
        ' reading dev_num raises an exception. A Nothing name is passed as an empty string.
        rsettemp.Read()
        ref = CInt(rsettemp("dev_num"))
        rsettemp.Close()

        ' The interface lookup is not limited to ref, so the first interface_details_pmt row on
        ' any device with that address supplies the group name. No row gives False.
        cmmd = New Data.OleDb.OleDbCommand("SELECT interface_details_pmt.interface_group FROM interface_details_pmt where interface_details_pmt.interface_ip = ? ", con)
        cmmd.Parameters.AddWithValue("?", If(strNxtHopIP, ""))
        rsettemp = cmmd.ExecuteReader
        If rsettemp.HasRows = False Then
            export_check = False
            rsettemp.Close()
            Exit Function
        End If
        rsettemp.Read()
        Dim rsetpolicy As OleDb.OleDbDataReader
        Dim strGrpName As String
        strGrpName = rsettemp(0)
        rsettemp.Close()

        ' Export policies for that group on device ref are read in groups_index order and tried in
        ' that order. ref is concatenated as an integer, while the names go through positional
        ' parameters.
        cmmd = New Data.OleDb.OleDbCommand("SELECT export_policy from gropus_pmt where group_name = ? and dev_num =  " & ref & " order by groups_index ", con)
        cmmd.Parameters.AddWithValue("?", If(strGrpName, ""))
        rsettemp = cmmd.ExecuteReader

        If rsettemp.HasRows = False Then
            export_check = False
            rsettemp.Close()
            Exit Function
        Else
            ' For each policy, term names are read in match_index order. A term is listed once per
            ' match-condition row, so the same term may be examined more than once. A policy with
            ' no match rows ends the check with False at once, without trying later policies.
            While rsettemp.Read
                Dim cmmd2 As Data.OleDb.OleDbCommand
                cmmd2 = New Data.OleDb.OleDbCommand("SELECT  term_name from from_matchconditions_pmt where policy_name = ? and dev_num = " & ref & " order by match_index ", con)
                cmmd2.Parameters.AddWithValue("?", CStr(rsettemp(0) & ""))
                rsetpolicy = cmmd2.ExecuteReader
                If rsetpolicy.HasRows = False Then
                    export_check = False
                    rsetpolicy.Close()
                    rsettemp.Close()
                    Exit Function
                Else
                    Dim rsetpolicy_from As OleDb.OleDbDataReader
                    Dim bolFound As Boolean
                    While rsetpolicy.Read
                        cmmd2 = New Data.OleDb.OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & ref & " order by match_index ", con)
                        cmmd2.Parameters.AddWithValue("?", CStr(rsettemp(0) & ""))
                        cmmd2.Parameters.AddWithValue("?", CStr(rsetpolicy(0) & ""))
                        rsetpolicy_from = cmmd2.ExecuteReader

                        ' bolFound starts True, so a term with no protocol rows counts as
                        ' qualifying. The first protocol value other than "rip" fails the term and
                        ' stops its scan.
                        bolFound = True
                        While rsetpolicy_from.Read
                            If rsetpolicy_from(0) <> "rip" Then
                                bolFound = False
                                Exit While
                            End If
                        End While
                        rsetpolicy_from.Close()

                        ' Only the first action row by actions_index is read. With "accept" or no
                        ' rows the result is True; with "reject" it is False; any other value
                        ' leaves the return value at its default False. In every case the term
                        ' loop and then the policy loop are left, so the first qualifying term
                        ' decides.
                        If bolFound = True Then
                            cmmd2 = New Data.OleDb.OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & ref & " order by actions_index ", con)
                            cmmd2.Parameters.AddWithValue("?", CStr(rsettemp(0) & ""))
                            cmmd2.Parameters.AddWithValue("?", CStr(rsetpolicy(0) & ""))
                            rsetpolicy_from = cmmd2.ExecuteReader

                            If rsetpolicy_from.HasRows = False Then
                                export_check = True
                            Else
                                rsetpolicy_from.Read()
                                If rsetpolicy_from(0) = "accept" Then
                                    export_check = True
                                ElseIf rsetpolicy_from(0) = "reject" Then
                                    export_check = False
                                End If
                            End If

                            rsetpolicy_from.Close()

                            Exit While
                        End If
                    End While

                    rsetpolicy.Close()
                    ' When no term of this policy qualified, bolFound is False and the next policy
                    ' is tried. If no policy qualifies, the function ends with its default False.
                    ' Example: for policies p1 and p2, where p1's only term has protocol "static"
                    ' and p2's term has "rip" with action "accept", p1 is passed over and p2
                    ' yields True.
                    If bolFound = True Then
                        Exit While
                    End If
                End If
            End While
            ' Reached only after the policy loop, whether it ended early or ran out; the early
            ' exits above close their own readers.
            rsettemp.Close()
        End If

    End Function


End Class
