-- Test data: two organisations, a department, users at the three levels and documents of each type.
INSERT INTO rekv (nn, naim) VALUES (1, 'Организация А');
INSERT INTO rekv (nn, naim, pre1, pre2, pre3) VALUES (2, 'Организация Б', 'ВХ-', 'ИС-', 'ВН-');

-- Канцелярия is a department row; Иванов sees every document, Петров those whose pop1-pop5 name
-- him or Канцелярия, Сидоров also those naming him as executor. Rights group 2 lacks internal ones.
INSERT INTO login9 (text, parent, key) VALUES ('Канцелярия', '0_', 'k1');
INSERT INTO login9 (text, parent, key, viv, ispolyes, usv) VALUES
    ('Иванов', 'k1', 'u1', false, false, 1), ('Петров', 'k1', 'u2', true, false, 2), ('Сидоров', 'k1', 'u3', true, true, 1);
INSERT INTO login10 (usv, text) VALUES (1, 'Входящая корреспонденция'), (1, 'Исходящая корреспонденция'),
    (1, 'Внутренние документы'), (2, 'Входящая корреспонденция'), (2, 'Исходящая корреспонденция');

INSERT INTO vx (nom, org, nmestonah, datt0, otpr, tema, ktr, period, dsnk0, pop1, pop2, otvall, foto2) VALUES
    (1, 1, '9', '01.02.2026', 'ООО Ромашка', 'Поставка', true, 1, '', 'Петров', '', '', 'карточка.txt'),
    (2, 1, '10', '02.02.2026', 'ЗАО Лютик', 'Аренда', false, 0, '05.03.2026', '', 'Канцелярия', '', ''),
    (3, 1, '11', '03.02.2026', 'ИП Васильев', 'Письмо', false, 0, '', '', '', 'Козлов, Сидоров', ''),
    (4, 1, '8', '04.02.2026', 'ООО Ромашка', 'Счёт', false, 0, '', '', '', '', ''),
    (5, 2, '7', '05.02.2026', 'ООО Ромашка', 'Чужое', false, 0, '', 'Петров', '', '', '');
INSERT INTO ish (nomis, org, nmestonah, blank, datt0, pol, doppol1, doppol3, otprav, tema, kon, period, foto2) VALUES
    (1, 1, '1', 'б', '03.03.2026', 'ООО Ромашка', 'ЗАО Лютик', 'ИП Васильев', 'Сидоров', 'Ответ', true, 2, 'исходящий.txt');
INSERT INTO ish (nomis, org, nmestonah, tema) SELECT g, 1, g::text, 'Исходящее ' || g FROM generate_series(100, 111) g;
INSERT INTO vnu (nomis, org, nmestonah, datt0, poluch, pol, ispol, tema, period, datisp0, foto2) VALUES
    (1, 1, '1', '04.04.2026', 'Сидоров', 'Всем отделам', 'Козлов', 'Приказ', 3, '10.04.2026', 'внутренний.txt');

INSERT INTO fotvx VALUES (11, 1, 'скан.pdf', 'fotvx'), (14, 4, 'счёт.pdf', 'fotvx4');
INSERT INTO vxpril VALUES (12, 1, 'приложение.pdf', 'vxpril');
INSERT INTO avxof VALUES (13, 1, 'ответ.doc', 'avxof');
INSERT INTO fotis VALUES (21, 1, 'исх.pdf', 'fotis');
INSERT INTO aisof VALUES (23, 1, 'исх-ответ.doc', 'aisof');
INSERT INTO fotvnu VALUES (31, 1, 'вн.pdf', 'fotvnu');
INSERT INTO vnpril VALUES (32, 1, 'вн-приложение.pdf', 'vnpril');
INSERT INTO avnof VALUES (33, 1, 'вн-ответ.doc', 'avnof');
INSERT INTO filevx VALUES (1, 'filevx');
INSERT INTO fileis VALUES (1, 'fileis');
INSERT INTO filevnu VALUES (1, 'filevnu');
