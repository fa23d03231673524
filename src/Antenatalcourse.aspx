<%@ Page Language="VB" AutoEventWireup="false" EnableEventValidation="false" CodeBehind="AntenatalCourse.aspx.vb" Culture="en-GB" Inherits="EMR_AntenatalCourse" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Antenatal Course</title>
    <link rel="stylesheet" href="../css/EMRStyle.css" type="text/css" />
    <link rel="stylesheet" href="../css/EMRPatientRecord.css" type="text/css" />
    <link href="../CSS/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link rel="stylesheet" href="../css/EMRPatientRecord.css" type="text/css" />
    <script type="text/javascript" src="../jqueryui/jquery.min.js"></script>
    <script type="text/javascript" src="../jqueryui/jquery-ui.min.js"></script>
    <script type="text/javascript" src="../Scripts/AntenatalCourse.js"></script>
  
    <script type="text/javascript" language="javascript">
        function ClickPrint() {
            var PTNO = '<%=Request("VisitNo")%>';
                var docode = '<%= Request("DoCode")%>';
                var opnKey = $("#hidOPNKey").val();
                window.parent.$("#divTreatmentprint").show();
                window.parent.$("#divTreatmentprint").attr('src', "PrintPreview.aspx?Page=ANTENATALSUMMARY&PT_NO=" + '<%= Request("PT_NO")%>' + '&OPN_KEY=' + opnKey + "&DoCode=" + '<%= Request("DoCode")%>' + "&IpOpFlag=2&Pt_No=" + '<%= Request("Pt_No")%>' + "&PreviewMode=yes");
        }
    </script>

</head>
<body>
    <form id="PrevPregnancies" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
        <asp:UpdateProgress runat="server" ID="updateProgress1">
            <ProgressTemplate>
                <div class="divLoadStatus" style="top: 40px">
                    Working...Please Wait...
                </div>
            </ProgressTemplate>
        </asp:UpdateProgress>

        <div id="main">
            <div  style="height: 5%; border: 1px solid #f1f1f1; vertical-align: middle;margin-top: 1%;">
                <table style="width: 100%; border-collapse: collapse;" cellspacing="0" cellspadding="0" ">
                    <tr style="line-height:15px;" >
                        <td style="width:12%;white-space:initial;">
                              <label style="font-weight: bold;">Antenatal DETAILS</label></td>
                         <td style="width:3%;white-space:initial;"><label style="font-weight: bold;">Gravida</label></td>
                        <td style="width: 14%; font-weight: bold;">
                           <input type="text" id="txtGravida" runat="server" style="width: 90%;" maxlength="10"/></td>
                       <td style="width:3%;white-space:initial;">
                         Para
                       </td>
                        <td style="width: 14%; font-weight: bold;">
                           <input type="text" id="txtPara" runat="server" style="width: 90%; " maxlength="10"/></td>
                        <td style="width:3%;white-space:initial;">
                            Total live births
                        </td>
                        <td style="width: 14%; font-weight: bold;">
                           <input type="text" id="txtlivebirth" runat="server" style="width: 90%;" maxlength="2" onkeypress="return numOnly(event)" /></td>

                        <td style="width:3%;white-space:initial;">
                          Total abortions
                        </td>
                        <td style="width: 14%; font-weight: bold;">
                           <input type="text" id="txttotabortions" runat="server" style="width: 90%;" maxlength="2" onkeypress="return numOnly(event)" /></td>
                        <td style="width:3%;white-space:initial;">
                         Total ectopic
                        </td>
                        <td style="width: 14%; font-weight: bold;">
                           <input type="text" id="txtEctopic" runat="server" style="width: 90%;" maxlength="2" onkeypress="return numOnly(event)" /></td>

                        <td style="width:3%;white-space:initial;">
                        Total stillbirths

                        </td>
                        <td style="width: 14%; font-weight: bold;">
                           <input type="text" id="txtStillbirths" runat="server" style="width: 90%;" maxlength="2" onkeypress="return numOnly(event)" /></td>
                    </tr>
                </table>

            </div>

            <div id="divDetail" style="height: 50%; overflow: hidden; min-height: 256px;">
                <asp:UpdatePanel runat="server" ID="updPanel1" UpdateMode="Conditional">
                    <ContentTemplate>
                        <input type="hidden" id="hidMode" runat="server" />
                         <input type="hidden" id="hidOPNKey" runat="server" />
                        <input type="hidden" id="hidStartOPNKey" runat="server" />
                        <asp:Repeater runat="server" ID="rptCourseDetail">
                            <HeaderTemplate>
                                <table id="tblCourseDetal" class="TableData" style="width: 100%;" border="1" cellspacing="0" cellpadding="0">
                                    <thead>
                                        <tr class="EMRLabelMenu" style="line-height: 15px;">
                                            <th style="width: 8%;font-weight: bold;white-space:initial;" align="center">
                                            </th>
                                            <th id="thDate" style="width: 3%;font-weight: bold;white-space:initial;" align="left">Date
                                            </th>
                                            <th id="thGestAgeD" runat="server" style="width: 3%;font-weight: bold;white-space:initial;" align="left">G.A  (D)
                                            </th>
                                            <th id="thliquorstatus" runat="server" style="width: 8%;font-weight: bold;white-space:initial;" align="left">Liquor status
                                            </th>
                                             <th id="thOdema" runat="server" style="width: 3%;font-weight: bold;white-space:initial;" align="left">Odema ft.
                                            </th>
                                            <th style='width: 8%;font-weight: bold;white-space:initial;' align="left">Return Visit</th>
                                             <th id="thSignature" runat="server" style="width: 3%;font-weight: bold;white-space:initial;" align="left">Signature</th>
                                            <th id="thHighRisk" runat="server" style="width: 3%;font-weight: bold;white-space:initial;" align="left">High    Risk</th>
                                        </tr>
                                    </thead>
                                    <tbody>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr class="TableData">
                                    <td style='width: 2%;white-space:initial;'><%# Convert.ToString(Container.ItemIndex + 1, System.Globalization.CultureInfo.CurrentCulture)%>
                                       
                                        <input type="hidden" id="hidDate" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_DATE"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidGestAgeD" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_GESTAGE"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidGestAgeU" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_GESTAGEU"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidfundalht" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_FUNDALHT"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidBP" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_BP"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidUrineSugar" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_URINESUG"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidHB" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_HB"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidPresentation" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_PRESENTN"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidFHS" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_FH"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidLiquorStatus" runat="server" value='<%# Convert.ToString(Container.DataItem("ACC_LIQUORSTATE"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidOdema" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_ODEMAFT"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                        
                                         <input type="hidden" id="hidReturnVisit" runat="server" value='<%# Convert.ToString(Container.DataItem("AND_RETVISIT"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidSignature" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_SIGN"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidhighrisk" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_HRISK"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidWeight" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_WEIGHT"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidcomments" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_COMM"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                         <input type="hidden" id="hidItemSlno" runat="server" value='<%# Convert.ToString(Container.DataItem("AC_SLNO"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                            <input type="hidden" id="hidSaved" runat="server" value='<%# Convert.ToString(Container.DataItem("Saved"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                            <input type="hidden" id="hidRemoved" runat="server" value='<%# Convert.ToString(Container.DataItem("Removed"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                    </td>
                                    
                                      <td style='width: 8%;'><%# Convert.ToString(Container.DataItem("AC_DATE"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td style='width: 3%;white-space:initial;' id="tdGestAgeD" runat="server"><%# Convert.ToString(Container.DataItem("AC_GESTAGE"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                      <td  style='width: 3%;'><%# Convert.ToString(Container.DataItem("AC_GESTAGEU"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td  style='width: 8%;'><%# Convert.ToString(Container.DataItem("AC_FUNDALHT"), System.Globalization.CultureInfo.CurrentCulture)%></td>                                    
                                    <td  style='width: 3%;'><%# Convert.ToString(Container.DataItem("AC_BP"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style='width: 3%;'><%# Convert.ToString(Container.DataItem("AC_URINESUG"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style='width: 3%;'><%# Convert.ToString(Container.DataItem("AC_HB"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                      <td style='width: 8%;'><%# Convert.ToString(Container.DataItem("AC_PRESENTN"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                       <td style='width: 3%;'><%# Convert.ToString(Container.DataItem("AC_FH"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style='width: 8%;white-space:initial;' id="tdliquorState" runat="server"><%# Convert.ToString(Container.DataItem("ACC_LIQUORSTATE"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                      <td style='width: 3%;white-space:initial;' id="tdOdema" runat="server"><%# Convert.ToString(Container.DataItem("AC_ODEMAFT"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     
                                     <td style='width: 8%;'><%# Convert.ToString(Container.DataItem("AND_RETVISIT"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style='width: 3%;white-space:initial;' id="tdSignature" runat="server"><%# Convert.ToString(Container.DataItem("AC_SIGN"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td style='width: 3%;white-space:initial;' id="tdHighrisk" runat="server"><%# Convert.ToString(Container.DataItem("AC_HRISK"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td style='width: 8%;white-space:initial;'><%# Convert.ToString(Container.DataItem("AC_WEIGHT"), System.Globalization.CultureInfo.CurrentCulture)%></td>                           
                                   <td style='word-wrap: break-word;width: 12%;white-space:initial; text-overflow: ellipsis;white-space: pre-wrap;word-break: break-all;'><%# Convert.ToString(Container.DataItem("AC_COMM"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td align="center" style='width: 4%;white-space:initial;' nowrap >
                                        <asp:ImageButton runat="server" ID="imgEdit" Style="padding: 0px" CssClass="NewButton" ImageUrl="../Img/Edit.png" ToolTip="Edit Row" CommandName="EditRow" CommandArgument='<%# Convert.ToString(Container.DataItem("AC_SLNO"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                    </td>
                                    <td nowrap style='width: 4%;'>
                                        <asp:ImageButton runat="server" ID="imgDelete" Style="padding: 0px" CssClass="NewButton" ImageUrl="../Img/boxclose.png" ToolTip="Delete Row" CommandName="DeleteRow" CommandArgument='<%# Convert.ToString(Container.DataItem("AC_SLNO"), System.Globalization.CultureInfo.CurrentCulture)%>' />

                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                <tr class="TableData">
                                    <td><input type="hidden" id="hidfooterItemSlno" runat="server" /></td>
                                    <td>
                                        <input type="text" id="txtfooterdate" runat="server" style="width: 83%;" class=" Mandatory clsclear" />
                                    </td>

                                    <td id="tdfooterGestAgeD" runat="server">
                                        <input type="text" id="txtfootergestageD" runat="server" style="width: 80%;" class="clsclear" maxlength="3" onkeypress="return numOnly(event)" />
                                    </td>
                                      <td>
                                        <input type="text" id="txtfootergestageU" runat="server" style="width: 80%;" class="clsclear" maxlength="6" />
                                    </td>
                                    <td>
                                     
                                        <input type="text" id="txtselect" runat="server" placeholder="Select" style="width:90%;" class="clsclear" maxlength="10" />

                                        <select id="slct2" style="width:90%">
                                            <option value='0'>NIL</option>

                                            <option value='0'>+</option>
                                            <option value="1">++</option>
                                            <option value="2">+++</option>
                                            <option value="3">++++</option>
                                        </select>

                                    </td>
                                    <td>
                                        <input type="text" id="txtfooterBP" runat="server" style="width:  80%;" class="clsclear" maxlength="7" />
                                    </td>
                                      <td>
                                        <asp:DropDownList ID="ddlFooterUrineSugar" runat="server" Width="100%" class="clsclear">
                                            <asp:ListItem Value="NIL">NIL</asp:ListItem>
                                            <asp:ListItem Value="+">+</asp:ListItem>
                                            <asp:ListItem Value="++">++</asp:ListItem>
                                            <asp:ListItem Value="+++">+++</asp:ListItem>
                                            <asp:ListItem Value="++++">++++</asp:ListItem>
                                        </asp:DropDownList>
                                    </td>
                                     <td>
                                        <input type="text" id="txtfooterHb" runat="server" style="width:  80%;" class="clsclear" maxlength="10" />
                                    </td>
                                    <td>
                                          <asp:DropDownList ID="ddlPresentation" runat="server" Width="90%" class="clsclear">
                                            <asp:ListItem Value=""></asp:ListItem>
                                            <asp:ListItem Value="CEPHALIC">CEPHALIC</asp:ListItem>
                                            <asp:ListItem Value="VERTEX">VERTEX</asp:ListItem>
                                            <asp:ListItem Value="BREECH">BREECH</asp:ListItem>
                                            <asp:ListItem Value="OBLIQUE">OBLIQUE</asp:ListItem>
                                            <asp:ListItem Value="TRANSVERSE">TRANSVERSE</asp:ListItem>
                                        </asp:DropDownList>
                                      
                                    </td>
                                     <td>
                                        <input type="text" id="txtfooterFHS" runat="server" style="width:  80%;" class="clsclear" maxlength="10" />
                                    </td>
                                    <td id="tdfooterLiqstatus" runat="server">
                                        <input type="text" id="txtfooterLiquorstatus" runat="server" style="width:  80%;" class="clsclear" maxlength="10" />
                                    </td>
                                     <td id="tdfooterOdema" runat="server">
                                        <input type="text" id="txtfooterodema" runat="server" style="width:  80%;" class="clsclear" maxlength="25" />
                                    </td>
                                       <td>
                                        <input type="text" id="txtFooterReturnVisit" runat="server" style="width:  80%;" class="datepick clsclear Mandatory"/>
                                    </td>
                                      <td id="tdfooterSignature" runat="server">
                                        <input type="text" id="txtfooterSignature" runat="server" style="width:  80%;" class="clsclear" maxlength="10" />
                                    </td>
                                    <td id="tdfooterHighRisks" runat="server">
                                        <input type="text" id="txtFooterHighrisk" runat="server" style="width:  80%;" class="clsclear" maxlength="10" />
                                    </td>
                                    <td>
                                        <input type="text" id="txtfooterWeight" runat="server" style="width:  80%;" class="clsclear" maxlength="8" onkeypress="return numDotOnly(event)" />
                                    </td>
                                  
                                  
                                    <td>
                                        <input type="text" id="txtFooterComments" runat="server" style="width: 90%;" class="clsclear" maxlength="100" />
                                    </td>
                                    <td align="right" nowrap>

                                        <asp:ImageButton runat="server" ImageUrl="../Img/OK.png" Style="padding: 2px" CommandName="AddRow" CssClass="NewButton" ID="imgAdd" ToolTip="Add Item" />

                                    </td>
                                </tr>
                                    </tbody>
                                </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </ContentTemplate>
                </asp:UpdatePanel>
            </div>

            <div id="divPreviousDetail" style="height: 39%;width:100%;">
                <asp:UpdatePanel runat="server" ID="UpdatePanel1" UpdateMode="Conditional">
                    <ContentTemplate>
                   <span class="BoxView" style="float: left;">Previous Course Details</span>
                        <span class="BoxView" style="float: left;" id="spanPrevDate" runat="server">Started on  <label runat="server" id="lblPrevDate"></label></span>
                     <div runat="server" id="prevdetail">
                           <asp:Repeater runat="server" ID="rptPrevCourse">
                            <HeaderTemplate>
                                <table id="tblPrevDetal" class="TableData" style="width: 100%;" border="1" cellspacing="0" cellpadding="0">
                                    <thead>
                                        <tr class="EMRLabelMenu" style="line-height: 15px;">
                                            <th style="width: 8%;font-weight: bold;white-space:initial;" align="center">
                                            </th>
                                            <th id="Th1" style="width: 5%;font-weight: bold;white-space:initial;" align="left">Date
                                            </th>
                                            <th id="thGestAgeD" runat="server" style="width: 5%;font-weight: bold;white-space:initial;" align="left">G.A(D)
                                            </th>
                                            <th id="thliquorstatus" runat="server" style="width: 8%;font-weight: bold;white-space:initial;" align="left">Liquor status
                                            </th>
                                             <th id="thOdema" runat="server" style="width: 5%;font-weight: bold;white-space:initial;" align="left">Odema ft.
                                            </th>
                                            <th style='width: 8%;font-weight: bold;white-space:initial;' align="left">Return Visit</th>
                                             <th id="thSignature" runat="server" style="width: 5%;font-weight: bold;white-space:initial;" align="left">Signature</th>
                                            <th id="thHighRisk" runat="server" style="width: 5%;font-weight: bold;white-space:initial;" align="left">High Risk</th>
                                        </tr>
                                    </thead>
                                    <tbody>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr class="TableData">
                                    <td style="width:2%;white-space:initial;"><%# Convert.ToString(Container.ItemIndex + 1, System.Globalization.CultureInfo.CurrentCulture)%>
                                      <input type="hidden" id="hidopnkey" runat="server" value='<%# Convert.ToString(Container.DataItem("OPN_KEY"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                    </td>
                                   
                                    <td style="width:8%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_DATE"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td id="tdGestAgeD" runat="server" style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_GESTAGE"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                      <td style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_GESTAGEU"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_FUNDALHT"), System.Globalization.CultureInfo.CurrentCulture)%></td>                                    
                                    <td style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_BP"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style="width:8%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_URINESUG"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_HB"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                      <td style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_PRESENTN"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                       <td style="width:5%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_FH"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                     <td style="width:5%;white-space:initial;" id="tdliquorState" runat="server"><%# Convert.ToString(Container.DataItem("ACC_LIQUORSTATE"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                      <td style="width:5%;white-space:initial;" id="tdOdema" runat="server"><%# Convert.ToString(Container.DataItem("AC_ODEMAFT"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                                                    
                                    <td style="width:8%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AND_RETVISIT"), System.Globalization.CultureInfo.CurrentCulture)%></td>  
                                     <td style="width:5%;white-space:initial;" id="tdSignature" runat="server"><%# Convert.ToString(Container.DataItem("AC_SIGN"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td style="width:5%;white-space:initial;" id="tdHighrisk" runat="server"><%# Convert.ToString(Container.DataItem("AC_HRISK"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td style="width:8%;white-space:initial;"><%# Convert.ToString(Container.DataItem("AC_WEIGHT"), System.Globalization.CultureInfo.CurrentCulture)%></td>                           
                                   <td  style='word-wrap: break-word;width:10%;white-space:initial;word-break: break-all;'><%# Convert.ToString(Container.DataItem("AC_COMM"), System.Globalization.CultureInfo.CurrentCulture)%></td>
                                    <td></td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                               </tbody>

                                </table>
                            </FooterTemplate>
                        </asp:Repeater>
                         </div>
                    </ContentTemplate>
                </asp:UpdatePanel>
            </div>
        </div>
        <div id="divFooterTools" class="LGBorder LGShadow" style="position: fixed; bottom: -4px; left: 0px; background-color: #f1f1f1; width: 100%; padding: 10px; text-align: right;">
            <asp:UpdatePanel runat="server" ID="updButtons" UpdateMode="Conditional">
               <ContentTemplate>
                      <asp:Button runat="server" ID="btSave" CssClass="NewButton" Text="Save [Alt+S]" Style="margin-right: 25px; height:30PX;width:100PX;" UseSubmitBehavior="false" />
          
                </ContentTemplate>
            </asp:UpdatePanel>

          
        </div>
    </form>
</body>
</html>
