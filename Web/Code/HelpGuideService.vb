''' <summary>
''' Holds the one shared help catalog. The class has no fields and no constructor logic, so every
''' instance returns the same content, and creating one per request costs nothing beyond building
''' the list.
''' </summary>
Public Class HelpGuideService
    ''' <summary>
    ''' Returns the full help catalog as sections, each holding topics with a summary, feature
    ''' lines, usage steps and related page paths. The method takes no input and reads no database,
    ''' file or session state. Its result does not depend on the current user, role or branch, so
    ''' any per-user filtering has to happen in the caller. Because the content is fixed in code,
    ''' changing help text means changing this method and redeploying.
    ''' </summary>
    Public Function GetSections() As List(Of HelpGuideSectionRecord)
        ' Each call builds a fresh list through nested collection and object initializers, so a
        ' caller can sort, filter or remove entries without affecting later calls. The list holds
        ' seven sections in a fixed order, with fifteen topics in all: three under Sales & Returns
        ' and two under each other section. Position in the list is the only ordering the records
        ' carry, since there is no sort key. RelatedPages entries are plain relative path strings
        ' that nothing here checks, so renaming or moving a page means editing the matching
        ' strings by hand.
        Return New List(Of HelpGuideSectionRecord) From {
            New HelpGuideSectionRecord With {
                .Title = "Getting Started",
                .Description = "A quick orientation for daily users, supervisors, and support staff.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Daily startup workflow",
                        .Summary = "Use this order to keep the day structured and avoid missing controls.",
                        .Features = New List(Of String) From {
                            "Switch to the correct branch before posting transactions.",
                            "Open a cash session if your role uses cashier balancing.",
                            "Confirm product, customer, supplier, and payment masters are ready before entry begins."
                        },
                        .HowToUse = New List(Of String) From {
                            "Start from Dashboard for activity and trend visibility.",
                            "Open Sales, Purchase, Returns, or Voucher pages from the main menu based on the transaction type.",
                            "Use Reports and Analytics to review day-end performance after entries are complete."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Dashboard/Home.aspx",
                            "CashSessions.aspx",
                            "Reports/Index.aspx",
                            "Analytics/Index.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Branch-aware working",
                        .Summary = "Vendro respects user branch access across dashboards, transactions, analytics, and masters.",
                        .Features = New List(Of String) From {
                            "Topbar branch switcher limits data to your allowed branches.",
                            "Analytics dashboards allow one branch or all accessible branches for comparison.",
                            "Operational pages continue to post against the current working branch."
                        },
                        .HowToUse = New List(Of String) From {
                            "Choose the branch from the top-right selector before opening an entry page.",
                            "In Analytics, use Branch plus From Date and To Date together for comparison.",
                            "If data looks missing, verify the active branch first."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Analytics/View.aspx",
                            "Dashboard/Home.aspx"
                        }
                    }
                }
            },
            New HelpGuideSectionRecord With {
                .Title = "Sales & Returns",
                .Description = "Daily customer billing, returns, loyalty, and exchange workflows.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Sales invoice entry",
                        .Summary = "Create fast counter invoices with barcode scan, customer selection, salesperson, discount controls, and payment capture.",
                        .Features = New List(Of String) From {
                            "Barcode and search-based item selection.",
                            "Customer quick-add, loyalty integration, salesperson assignment, and payment method selection.",
                            "Per-item tax, unit sale, service item, bonus quantity, and margin-aware discount support."
                        },
                        .HowToUse = New List(Of String) From {
                            "Select customer and salesperson first when possible.",
                            "Add items through barcode or search and adjust qty, bonus, or discount inside the cart.",
                            "Confirm payable, payment method, and received amount before saving and printing."
                        },
                        .RelatedPages = New List(Of String) From {
                            "SalesInvoiceEntry.aspx",
                            "SalesHistory.aspx",
                            "printSalesInvoice.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Sales return entry",
                        .Summary = "Load a source invoice, return selected lines, and optionally create a replacement sale in the same workflow.",
                        .Features = New List(Of String) From {
                            "Source invoice lookup with returnable line controls.",
                            "Return total, replacement sale total, and automatic net refundable or net payable calculation.",
                            "Combined save posts a sales return and a new sales invoice safely in one transaction."
                        },
                        .HowToUse = New List(Of String) From {
                            "Load the original invoice first, then add or edit return quantities.",
                            "If the customer is exchanging items, add new replacement products in the replacement sale section below.",
                            "Review net settlement before saving. The system will create both documents together for a new exchange."
                        },
                        .RelatedPages = New List(Of String) From {
                            "SalesReturnEntry.aspx",
                            "SalesReturns.aspx",
                            "printSalesReturn.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Loyalty program",
                        .Summary = "Customer loyalty supports earning, redemption, balances, adjustments, and reporting.",
                        .Features = New List(Of String) From {
                            "Rule setup for points earning, redemption, expiry, and optional tier structure.",
                            "Invoice-level earning and redemption with return reversal support.",
                            "Balance inquiry, loyalty ledger, manual adjustment, and loyalty reports."
                        },
                        .HowToUse = New List(Of String) From {
                            "Configure rules in setup before using loyalty on live invoices.",
                            "During sales entry, select an eligible customer to allow loyalty earning or redemption.",
                            "Use reports to monitor balances, expiry, and customer loyalty activity."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Setup/LoyaltyRuleSetup.aspx",
                            "LoyaltyBalanceInquiry.aspx",
                            "LoyaltyLedger.aspx",
                            "Reports/LoyaltyReports.aspx"
                        }
                    }
                }
            },
            New HelpGuideSectionRecord With {
                .Title = "Purchase & Stock Movement",
                .Description = "Supplier buying, returns, transfer, damage, and stock tracking.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Purchase invoices and returns",
                        .Summary = "Record supplier invoices, batch details, expiry-sensitive stock, and supplier returns.",
                        .Features = New List(Of String) From {
                            "Supplier-based purchase entry with multi-line item draft.",
                            "Purchase returns for reversing supplier stock and value.",
                            "History and print pages for both invoice and return flows."
                        },
                        .HowToUse = New List(Of String) From {
                            "Pick the supplier and add products with qty, rate, and stock details.",
                            "Use purchase return when stock is sent back to supplier rather than damaged internally.",
                            "Check purchase history after posting to confirm supplier values and totals."
                        },
                        .RelatedPages = New List(Of String) From {
                            "PurchaseInvoiceEntry.aspx",
                            "PurchaseInvoiceReport.aspx",
                            "PurchaseReturnEntry.aspx",
                            "PurchaseReturns.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Inventory transfers and damage items",
                        .Summary = "Move stock across branches or write off damaged inventory with traceability.",
                        .Features = New List(Of String) From {
                            "Branch-to-branch transfer with quantity and valuation control.",
                            "Damage item posting with reason and amount tracking.",
                            "Inventory movement and stock reports reflect these transactions."
                        },
                        .HowToUse = New List(Of String) From {
                            "Use Inventory Transfer when stock remains usable and changes branch location.",
                            "Use Damage Items when stock leaves usable inventory permanently.",
                            "Validate through Inventory Reports after posting."
                        },
                        .RelatedPages = New List(Of String) From {
                            "InventoryTransferEntry.aspx",
                            "InventoryTransfers.aspx",
                            "DamageItemEntry.aspx",
                            "DamageItems.aspx",
                            "Reports/InventoryMovementReport.aspx"
                        }
                    }
                }
            },
            New HelpGuideSectionRecord With {
                .Title = "Products, Families & Variants",
                .Description = "Smarter product setup for families, variants, tax, pricing, and barcode control.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Product families and variants",
                        .Summary = "Products are organized by family, with variant-level barcode, code, price, and sales behavior.",
                        .Features = New List(Of String) From {
                            "Family search includes variant name, barcode, product code, and variant code.",
                            "New variants auto-fill from the last variant in the same family.",
                            "Auto barcode generation respects gaps and fixed-width numeric series."
                        },
                        .HowToUse = New List(Of String) From {
                            "Create or search a family first, then add variants under that family.",
                            "When adding a new variant, review only the fields that should differ from the previous variant.",
                            "Use manual barcode entry only when you intentionally want a special barcode outside the auto sequence."
                        },
                        .RelatedPages = New List(Of String) From {
                            "ProductsIndex.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Product tax and selling controls",
                        .Summary = "Every product or service can carry its own tax rule while still defaulting from branch setup.",
                        .Features = New List(Of String) From {
                            "Default branch tax appears automatically for new products.",
                            "Per-product tax can be changed for special taxable or exempt items.",
                            "Service item flag, track inventory flag, alternate selling unit, and pricing behavior are saved per item."
                        },
                        .HowToUse = New List(Of String) From {
                            "Review the auto-filled tax percent when creating a new item.",
                            "Override tax only when the item follows a different rule than the branch default.",
                            "For service items, disable inventory tracking where appropriate."
                        },
                        .RelatedPages = New List(Of String) From {
                            "ProductsIndex.aspx",
                            "Setup/Branches.aspx"
                        }
                    }
                }
            },
            New HelpGuideSectionRecord With {
                .Title = "Payments, Cash & Controls",
                .Description = "Voucher posting, receipts, cash sessions, and cashier balancing.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Payment vouchers and receipts",
                        .Summary = "Capture outgoing payments and incoming customer receipts with correct category and account mapping.",
                        .Features = New List(Of String) From {
                            "Supports supplier, employee, expense, investor, fixed asset, and other controlled destinations.",
                            "Customer receipts track customer recovery separately from outgoing payments.",
                            "Legacy database compatibility keeps category resolution working across old and new data."
                        },
                        .HowToUse = New List(Of String) From {
                            "Choose paid from and paid to categories carefully before selecting accounts.",
                            "Use Customer Receipts for money received from customers, not Payment Vouchers.",
                            "Review voucher history after save to confirm category and account names."
                        },
                        .RelatedPages = New List(Of String) From {
                            "PaymentVoucherEntry.aspx",
                            "PaymentVouchers.aspx",
                            "CustomerPaymentReceiptEntry.aspx",
                            "CustomerPaymentReceipts.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Cash sessions",
                        .Summary = "Managers open and close sessions for specific users while assigned users can still post deposits.",
                        .Features = New List(Of String) From {
                            "Session is opened by manager for a selected cashier or user.",
                            "Session totals follow the assigned user transactions within the session window.",
                            "Assigned user can add deposits but cannot open or close the session."
                        },
                        .HowToUse = New List(Of String) From {
                            "Manager opens a session for the cashier before shift start.",
                            "Cashier posts sales and can record deposits during the session.",
                            "Manager reviews expected and actual closing values before closing."
                        },
                        .RelatedPages = New List(Of String) From {
                            "CashSessionEntry.aspx",
                            "CashSessions.aspx",
                            "Reports/CashSessionReport.aspx"
                        }
                    }
                }
            },
            New HelpGuideSectionRecord With {
                .Title = "Reports & Analytics",
                .Description = "Operational reports, financial insight, and branch comparison dashboards.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Operational reports",
                        .Summary = "Use reports for ledgers, summaries, profitability, GST, stock movement, and diagnostics.",
                        .Features = New List(Of String) From {
                            "Sales, purchase, ledger, inventory, GST, profitability, and staff performance reports.",
                            "System Errors and Audit Trail support support and accountability.",
                            "Print-ready layouts include company branding and report headers."
                        },
                        .HowToUse = New List(Of String) From {
                            "Start from the Reports hub and open the relevant report family.",
                            "Use date filters and branch selection before running large reports.",
                            "Use System Errors first when troubleshooting user-reported failures."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Reports/Index.aspx",
                            "Reports/SystemErrors.aspx",
                            "Reports/AuditTrail.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Analytics dashboards",
                        .Summary = "The Analytics module gives dashboard-style views with branch comparison and date-range filters.",
                        .Features = New List(Of String) From {
                            "Branch Overview, Business Analysis, Inventory, Sales, Loyalty, Staff Target, and more.",
                            "All dashboards support branch selection and explicit From Date and To Date.",
                            "Weekly sales trend is available on the main dashboard and inside analytics."
                        },
                        .HowToUse = New List(Of String) From {
                            "Open Analytics and choose the dashboard that matches your question.",
                            "Set From Date and To Date first, then switch between one branch and all accessible branches.",
                            "Use the same date window across dashboards when comparing performance."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Analytics/Index.aspx",
                            "Analytics/View.aspx",
                            "Dashboard/Home.aspx"
                        }
                    }
                }
            },
            New HelpGuideSectionRecord With {
                .Title = "Setup, Security & Administration",
                .Description = "Configuration, user rights, menus, and maintenance controls.",
                .Topics = New List(Of HelpGuideTopicRecord) From {
                    New HelpGuideTopicRecord With {
                        .Title = "Users, roles, and menu configuration",
                        .Summary = "Security controls decide which pages, reports, and setup areas each user can access.",
                        .Features = New List(Of String) From {
                            "User management with branch-role assignment.",
                            "Role permissions grouped by feature area.",
                            "Menu configuration to show, hide, or reroute menu entries."
                        },
                        .HowToUse = New List(Of String) From {
                            "Create the user first, then assign role and branch mapping.",
                            "Use Roles to decide feature access and Menu Setup to control visibility.",
                            "Re-login after permission changes if the user still sees the old menu."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Security/Users.aspx",
                            "Security/Roles.aspx",
                            "Security/MenuConfiguration.aspx"
                        }
                    },
                    New HelpGuideTopicRecord With {
                        .Title = "Keeping Help current",
                        .Summary = "This guide is driven from one central help catalog so future updates have a single maintenance point.",
                        .Features = New List(Of String) From {
                            "Feature help content is stored in one shared service.",
                            "The Help page automatically renders all sections from that catalog.",
                            "Future changes only need an update in the shared help registry instead of editing page markup everywhere."
                        },
                        .HowToUse = New List(Of String) From {
                            "When a feature changes, update the matching topic in HelpGuideService.",
                            "Add a new topic when a new module or workflow is introduced.",
                            "Use related page paths inside each topic so users can jump from help to action quickly."
                        },
                        .RelatedPages = New List(Of String) From {
                            "Help/Index.aspx",
                            "App_Code/Services/HelpGuideService.vb"
                        }
                    }
                }
            }
        }
    End Function
End Class
