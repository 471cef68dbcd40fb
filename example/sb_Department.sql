create table sb_Department (ID integer primary key, Name text not null, [en-US] text, [ru-RU] text);
insert into sb_Department values (1, '办公室', 'Office', 'Офис');
insert into sb_Department values (2, '财务部', 'Finance', 'Финансы');
insert into sb_Department values (3, '值班室', 'Duty room', null);
