-- CyravanParametros: the second database (setting CyravanParametros), read by OlaPago.BuscaPagos.

CREATE TABLE OlaPagoWebHook (
    pos_store_id varchar(50) NULL,
    pos_order_id varchar(50) NULL,
    subtotal money NULL,
    tip money NULL,
    payment_id varchar(100) NULL
)
GO
